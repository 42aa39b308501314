// Stand-in for the FDT common components: the FDT error "connect refused".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtConnectRefusedException : FdtException
    {
        public FdtConnectRefusedException()
        {
        }

        public FdtConnectRefusedException(string message) : base(message)
        {
        }

        public FdtConnectRefusedException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtConnectRefusedException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
