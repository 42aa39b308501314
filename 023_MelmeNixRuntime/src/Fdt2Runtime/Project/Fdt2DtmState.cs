namespace MelmeNix.DtmRuntime.Fdt2.Project
{
    /// <summary>
    /// Represents Fdt2.x statemachine values
    /// </summary>
    internal enum Fdt2DtmState
    {
        /// <summary>
        /// The states follow plug-in start-up and shutdown in order.
        /// </summary>
        Initial,
        Created,
        Initialized,
        Configuring,
        FinishingImport,
        ImportComplete,
        Running,
        CommunicationAllowed,
        CommunicationStopPending,
        StoppingCommunication,
        Detected,
        NotPowered,
        ReleasePending,
        ReleasePendingFailed,
        Releasing,
        Disposing,
        Disposed,
        Released,
        Final,
        Zombie
    }
}
