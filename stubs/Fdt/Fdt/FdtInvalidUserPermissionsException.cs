// Stand-in for the FDT common components: the FDT error "invalid user permissions".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtInvalidUserPermissionsException : FdtException
    {
        public FdtInvalidUserPermissionsException()
        {
        }

        public FdtInvalidUserPermissionsException(string message) : base(message)
        {
        }

        public FdtInvalidUserPermissionsException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtInvalidUserPermissionsException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
