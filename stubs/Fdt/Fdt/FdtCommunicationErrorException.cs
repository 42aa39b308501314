// Stand-in for the FDT common components: the FDT error "communication error".
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    public class FdtCommunicationErrorException : FdtException
    {
        public FdtCommunicationErrorException()
        {
        }

        public FdtCommunicationErrorException(string message) : base(message)
        {
        }

        public FdtCommunicationErrorException(string message, Exception innerException) : base(message, innerException)
        {
        }

        /// <summary>The communication error the channel reported.</summary>
        public Fdt.Communication.CommunicationError OccuredError { get; set; }

        protected FdtCommunicationErrorException(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }
    }
}
