// Stand-in for the FDT common components: the FDT error "operation cancelled".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtOperationCancelledException : FdtException
    {
        public FdtOperationCancelledException()
        {
        }

        public FdtOperationCancelledException(string message) : base(message)
        {
        }

        public FdtOperationCancelledException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtOperationCancelledException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
