using System;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Registration
{
    /// <summary>
    /// Progress of a catalog build (percent and what is being read).
    /// </summary>
    public sealed class BuildProgressEventArgs : EventArgs
    {
        public BuildProgressEventArgs(int progress, string message)
        {
            Progress = progress;
            Message = message;
        }

        public int Progress { get; private set; }

        public string Message { get; private set; }
    }

    /// <summary>
    /// A catalog build ended: the data set it built and an error message (null on success).
    /// </summary>
    public sealed class BuildFinishedEventArgs : EventArgs
    {
        public BuildFinishedEventArgs(DTMCatalogDataset dtmCatalogDataset, string message)
        {
            DtmCatalogDataset = dtmCatalogDataset;
            Message = message;
        }

        public DTMCatalogDataset DtmCatalogDataset { get; private set; }

        public string Message { get; private set; }
    }
}
