// Stand-in for the FDT common components: the FDT error "configuration error".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtConfigurationErrorException : FdtException
    {
        public FdtConfigurationErrorException()
        {
        }

        public FdtConfigurationErrorException(string message) : base(message)
        {
        }

        public FdtConfigurationErrorException(string message, Exception innerException) : base(message, innerException)
        {
        }

        protected FdtConfigurationErrorException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
