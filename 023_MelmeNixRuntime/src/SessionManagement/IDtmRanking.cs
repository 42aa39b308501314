namespace MelmeNix.Runtime.SessionManagement
{
    /// <summary>
    /// The interface allows for participation on the processing results of the session manager.<para/>
    /// DTMs for which they do cause a crash are excluded from auto-starts.<para/>
    /// Intended for usage by <see cref="ISessionManager"/>-, <see cref="ISessionCrashInfoStrategy"/>-, <see cref="ISessionRecoveryStrategy"/>- implementations.
    /// </summary>
    internal interface IDtmRanking
    {
        /// <summary>
        /// A sort of crash counter, yet weighted by <code>InvolvedUserInterfaces</code>
        /// </summary>
        int InvolvedCrashes { get; set; }

        /// <summary>
        /// Number of plug-in windows in place the previous session was crashed whilst they used to be open
        /// </summary>
        int InvolvedUserInterfaces { get; set; }

        /// <summary>
        /// A float value exclusively between <code>0.0f</code> and <code>1.0f</code> inclusively - the higher the value, the higher the risk for the overall process space to crash unrecoverably<para/>
        /// The session manager shall care for DTMs not inducing any crashes (InvolvedCrashes > 0) to immediately never consider to auto-start with their recovery pcoject.
        /// </summary>
        float CrashRisk { get; set; }

        /// <summary>
        /// True is returned in case their crash made the parent application crash as well
        /// </summary>
        /// <returns><code>CrashRisk == 1.0f</code></returns>
        bool CausesSureCrash();
    }
}
