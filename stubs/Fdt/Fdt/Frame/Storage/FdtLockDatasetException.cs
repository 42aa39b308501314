// Stand-in for the FDT 2 common components: a data set was changed without holding its lock.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Frame.Storage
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

        protected FdtLockDatasetException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
