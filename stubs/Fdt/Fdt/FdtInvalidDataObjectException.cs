// Stand-in for the FDT common components: the FDT error "invalid data object".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtInvalidDataObjectException : FdtException
    {
        public FdtInvalidDataObjectException()
        {
        }

        public FdtInvalidDataObjectException(string message) : base(message)
        {
        }

        public FdtInvalidDataObjectException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtInvalidDataObjectException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
