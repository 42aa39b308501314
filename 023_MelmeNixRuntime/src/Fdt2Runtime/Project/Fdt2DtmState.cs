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
        Running,
        CommunicationAllowed,
        CommunicationStopPending,
        StoppingCommunication,
        ReleasePending,
        ReleasePendingFailed,
        Releasing,
        Disposed,
        Released,
        Final,

        // The same states under the names the newer copy of the state machine (030) and its container use (the
        // container names the state with communication enabled, the DTM online, NotPowered).
        ImportComplete = Running,
        NotPowered = CommunicationAllowed,
        Detected = CommunicationStopPending,
        Disposing = ReleasePending,
        Zombie = ReleasePendingFailed
    }
}
