// Stand-in for the FDT common components: the FDT error "invalid reference".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtInvalidReferenceException : FdtException
    {
        public FdtInvalidReferenceException()
        {
        }

        public FdtInvalidReferenceException(string message) : base(message)
        {
        }

        public FdtInvalidReferenceException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtInvalidReferenceException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
