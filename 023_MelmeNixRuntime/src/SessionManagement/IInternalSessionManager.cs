namespace MelmeNix.Runtime.SessionManagement
{
    using Fdt.Frame.Storage;
    using MelmeNix.Runtime.Callbacks.Exceptions;
    using MelmeNix.Runtime.Persistence;

    /// <summary>
    /// Adds per-project session bookkeeping to the public session manager.
    /// </summary>
    internal interface IInternalSessionManager : ISessionManager
    {
        /// <summary>
        /// At most one session per project is expected, and CloseSession ends it.
        /// </summary>
        ISession CreateSession(IFrameProject project);
        void CloseSession(IFrameProject project);

        /// <summary>
        /// Returns the project's session and returns <code>null</code> if it doesn't exist.
        /// </summary>
        /// <param name="project">Marks the session</param>
        /// <returns><see cref="ISession"/> or <code>null</code></returns>
        ISession GetSession(IFrameProject project);

        /// <summary>
        /// A string that helps developers debugging and crafting support information
        /// </summary>
        string Location { get; set; }
    }
}
