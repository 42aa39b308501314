// Stand-in for the FDT common components: the FDT error "lock dataset".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtLockDatasetException : FdtException
    {
        public FdtLockDatasetException()
        {
        }

        public FdtLockDatasetException(string message) : base(message)
        {
        }

        public FdtLockDatasetException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtLockDatasetException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
