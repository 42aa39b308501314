// Stand-in for the FDT common components: the FDT error "cancel failed".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtCancelFailedException : FdtException
    {
        public FdtCancelFailedException()
        {
        }

        public FdtCancelFailedException(string message) : base(message)
        {
        }

        public FdtCancelFailedException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtCancelFailedException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
