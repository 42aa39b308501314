// Stand-in for the FDT common components: the FDT error "connection aborted".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtConnectionAbortedException : FdtException
    {
        public FdtConnectionAbortedException()
        {
        }

        public FdtConnectionAbortedException(string message) : base(message)
        {
        }

        public FdtConnectionAbortedException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtConnectionAbortedException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
