#region Using Directives

using System;

#endregion

namespace MelmeNix.Runtime.Fdt2Runtime.Registration {
    /// <summary>
    ///   BuildFinishedEventArgs
    /// </summary>
    internal sealed class BuildFinishedEventArgs : EventArgs {
        /// <summary>
        ///   Initializes a new instance of the <see cref="BuildFinishedEventArgs" /> class.
        /// </summary>
        /// <param name="dtmCatalogDataset">The DTM catalog dataset.</param>
        /// <param name="message">The message.</param>
        public BuildFinishedEventArgs(DTMCatalogDataset dtmCatalogDataset, string message) {
            // The values are set once here and exposed read-only, so handlers cannot change what
            // other handlers see.
            DtmCatalogDataset = dtmCatalogDataset;
            Message = message;
        }

        /// <summary>
        ///   Gets the DTM catalog dataset.
        /// </summary>
        /// <value>The DTM catalog dataset.</value>
        public DTMCatalogDataset DtmCatalogDataset {
            get;
            private set;
        }

        /// <summary>
        ///   Gets the message.
        /// </summary>
        /// <value>The message.</value>
        public string Message {
            get;
            private set;
        }
    }
}
