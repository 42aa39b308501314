using System;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Exceptions
{
    /// <summary>
    /// A call to an object on the other side of a CLR extension channel could not be made.
    /// </summary>
    [Serializable]
    public class RemoteCallException : ClrExtensionException
    {
        public RemoteCallException()
        {
        }

        public RemoteCallException(string message)
            : base(message)
        {
        }

        public RemoteCallException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        protected RemoteCallException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
