// Stand-in for the FDT common components: the FDT error "invalid value".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtInvalidValueException : FdtException
    {
        public FdtInvalidValueException()
        {
        }

        public FdtInvalidValueException(string message) : base(message)
        {
        }

        public FdtInvalidValueException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtInvalidValueException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
