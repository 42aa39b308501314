namespace MelmeNix.Runtime.SessionManagement
{
    using System;

    /// <summary>
    /// This interface represents the central caching entry for all session information.
    /// </summary>
    internal interface ISessionInformationHolder : IDisposable
    {
        /// <summary>
        /// Hint
        /// </summary>
        string Location { get; set; }

        /// <summary>
        /// Read-only; set by the holder itself.
        /// </summary>
        string BackUpLocation { get; }

        /// <summary>
        /// Collected session text.
        /// </summary>
        string Information { get; }

        /// <summary>
        /// False means nothing was written.
        /// </summary>
        bool Store(ISessionInfoStrategy strategy);
        /// <summary>
        /// The byte array is written as a backup copy to BackUpLocation.
        /// </summary>
        bool BackUp(byte[] backup);

        /// <summary>
        /// Returns the crashed projects found at the location and fills dtmList with unstable
        /// plug-ins.
        /// </summary>
        ISessionProjectInformation[] EvaluateCrashedProjects(string location, IInternalUnstableDtmList dtmList);

        /// <summary>
        /// Records the crash state so that it is found on the next start.
        /// </summary>
        void NotifyCrashed();
    }
}
