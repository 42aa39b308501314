#region Using Directives

using System;

#endregion

namespace MelmeNix.Runtime.Fdt2Runtime.Registration {
    /// <summary>
    ///   Handles Build-Progress
    /// </summary>
    internal sealed class BuildProgressEventArgs : EventArgs {
        /// <summary>
        ///   Initializes a new instance of the <see cref="BuildProgressEventArgs" /> class.
        /// </summary>
        /// <param name="progress">The progress value.</param>
        /// <param name="message">The message to be stored and displayed.</param>
        public BuildProgressEventArgs(int progress, string message) {
            // The progress value is stored as given, without any check on its range.
            Progress = progress;
            Message = message;
        }

        /// <summary>
        ///   Gets Progress
        /// </summary>
        public int Progress {
            get;
            private set;
        }

        /// <summary>
        ///   Gets the message which was passed in the BuildProgressEventArgs constructor.
        /// </summary>
        public string Message {
            get;
            private set;
        }
    }
}
