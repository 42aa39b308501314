// Stand-in for the FDT common components: the FDT error "no write access".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtNoWriteAccessException : FdtException
    {
        public FdtNoWriteAccessException()
        {
        }

        public FdtNoWriteAccessException(string message) : base(message)
        {
        }

        public FdtNoWriteAccessException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtNoWriteAccessException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
