// Stand-in for the FDT common components: the FDT error "invalid state".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtInvalidStateException : FdtException
    {
        public FdtInvalidStateException()
        {
        }

        public FdtInvalidStateException(string message) : base(message)
        {
        }

        public FdtInvalidStateException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtInvalidStateException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
