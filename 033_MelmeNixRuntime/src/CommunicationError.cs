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

        public CommunicationErrorEnum Error { get; private set; }

        public string Description { get; private set; }

        public override string ToString()
        {
            return Error + ": " + Description;
        }
    }
}
