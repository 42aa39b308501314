namespace MelmeNix.Runtime.SessionManagement
{
    using MelmeNix.Runtime.Callbacks;
    using System;

    internal interface ISession : IDisposable, MelmeNix.Runtime.Callbacks.ILogEventListener
    {
        /// <summary>
        /// Expression 'null' represents at least the wish to not engage in session management activities.
        /// </summary>
        IFrameProject Project { get; }

        /// <summary>
        /// An extension methods aks the session to take care of storing commandline arguments and writing important session information to disk.
        /// </summary>
        /// <param name="strategy">A complete caller-controlled workflow that is issued when the opportunity arises.</param>
        /// <returns><code>true</code> upon success, or <code>false</code> otherwise</returns>
        bool Store(ISessionInfoStrategy strategy);

        /// <summary>
        /// This property returns <code>true</code> is the current session is run with a specific command-line argument.
        /// </summary>
        bool ProtectedMode { get; }

        /// <summary>
        /// Considered mainly verbose collection of computing device information such as loaded FDT-DTMs, their progds, an exception number.
        /// </summary>
        ISessionInformationHolder InformationHolder { get; }

        /// <summary>
        /// Marks the session as crashed so that recovery runs on the next start.
        /// </summary>
        void NotifyCrashed();

        /// <summary>
        /// Text collected for logging; it is diagnostic only.
        /// </summary>
        string LoggingInformation { get; }
    }
}
