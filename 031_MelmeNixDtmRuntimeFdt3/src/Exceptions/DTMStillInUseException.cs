using System;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.Exceptions
{
    /// <summary>Raised when a DTM is to be released while clients still hold references to it.</summary>
    [Serializable]
    public class DTMStillInUseException : DTMException
    {
        public DTMStillInUseException(object sender, string dtmId, string message) : this(sender, dtmId, message, null) { }
        public DTMStillInUseException(object sender, string dtmId, string message, Exception innerException) : base(sender, dtmId, message, innerException) { }
        protected DTMStillInUseException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
