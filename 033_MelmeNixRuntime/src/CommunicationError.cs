using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A communication error reported with a DTM state change or a scan result.
    /// </summary>
    [Serializable]
    public class CommunicationError
    {
        public CommunicationError(CommunicationErrorEnum error, string description)
        {
            Error = error;
            Description = description;
        }

        /// <summary>An FDT 1.2 communication error reported for a channel.</summary>
        public CommunicationError(CommunicationErrorEnum error, string channel, string description)
            : this(error, description)
        {
            Channel = channel;
        }

        public CommunicationErrorEnum Error { get; private set; }

        public string Description { get; set; }

        /// <summary>The channel the error was reported for (FDT 1.2).</summary>
        public string Channel { get; private set; }

        /// <summary>The error code of an FDT 1.2 communication error.</summary>
        public string ErrorCode { get; set; }

        public override string ToString()
        {
            return Error + ": " + Description;
        }
    }
}
