namespace MelmeNix.Runtime.SessionManagement
{
    using Fdt.Frame.Storage;

    /// <summary>
    /// A hook interface to enable adding additional information the SessionManager-core (<see cref="ISessionManager"/>) does not provide.
    /// </summary>
    internal interface ISessionInfoStrategy
    {
        /// <summary>
        /// Whether the project is saved as part of storing the session.
        /// </summary>
        bool SaveProject { get; }
        /// <summary>
        /// Called for each plug-in substitute during the store.
        /// </summary>
        void Run(ISessionDtmSubstitute proxy);
        /// <summary>
        /// Device type this strategy concerns.
        /// </summary>
        TypeInfoProvider DeviceTypeInfo { get; }
    }
}
