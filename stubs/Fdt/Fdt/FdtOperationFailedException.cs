// Stand-in for the FDT common components: the FDT error "operation failed".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtOperationFailedException : FdtException
    {
        public FdtOperationFailedException()
        {
        }

        public FdtOperationFailedException(string message) : base(message)
        {
        }

        public FdtOperationFailedException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtOperationFailedException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
