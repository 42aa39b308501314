// Stand-in for the FDT common components: the FDT error "cannot close ui".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtCannotCloseUiException : FdtException
    {
        public FdtCannotCloseUiException()
        {
        }

        public FdtCannotCloseUiException(string message) : base(message)
        {
        }

        public FdtCannotCloseUiException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtCannotCloseUiException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
