// Stand-in for the FDT common components: the FDT error "device type not supported".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtDeviceTypeNotSupportedException : FdtException
    {
        public FdtDeviceTypeNotSupportedException()
        {
        }

        public FdtDeviceTypeNotSupportedException(string message) : base(message)
        {
        }

        public FdtDeviceTypeNotSupportedException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtDeviceTypeNotSupportedException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
