using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Progress of a long operation of the frame, a project or the catalog.
    /// </summary>
    [Serializable]
    public class ProgressEventArgs : EventArgs
    {
        public enum ProgressType
        {
            Ready,
            BuildCatalog,
            Reading,
            Committing,
            Closing,
            Opening,
            Disposing,
            disposing = Disposing,
            Percent
        }

        public ProgressEventArgs(ProgressType type, int progress, string message, bool within)
        {
            Type = type;
            Progress = progress;
            Message = message;
            Within = within;
        }

        public ProgressType Type { get; private set; }

        /// <summary>Percent done.</summary>
        public int Progress { get; private set; }

        public string Message { get; private set; }

        /// <summary>True while the operation runs; false once it ended.</summary>
        public bool Within { get; private set; }
    }
}
