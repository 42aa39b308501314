// Stand-in for the FDT common components: the FDT error "commit transaction failed".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtCommitTransactionFailedException : FdtException
    {
        public FdtCommitTransactionFailedException()
        {
        }

        public FdtCommitTransactionFailedException(string message) : base(message)
        {
        }

        public FdtCommitTransactionFailedException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtCommitTransactionFailedException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
