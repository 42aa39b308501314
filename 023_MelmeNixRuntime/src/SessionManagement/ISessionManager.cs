namespace MelmeNix.Runtime.SessionManagement
{
    using System;

    /// <summary>
    /// This interface represents the supportive contribution of the session manager to the application framework.
    /// </summary>
    internal interface ISessionManager : IDisposable //  PRQA S 3218
    {
        /// <summary>
        /// Aks the session manager to collect DTM-related data to account for exceptional situations in the future.
        /// </summary>
        /// <param name="session">Identifies the project whose DTMs are to scan.</param>
        /// <param name="strategy">Aks the session manager to choose him when the opportunity arises to store session information.</param>
        void StoreSessionInformation(ISession session, ISessionInfoStrategy strategy);
    }
}
