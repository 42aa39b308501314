namespace MelmeNix.DtmRuntime.Fdt2.Project
{
    /// <summary>
    /// State of an FDT 2 DTM container as its waiters see it (set from the DTM state machine's state).
    /// </summary>
    internal enum DtmContainerState
    {
        /// <summary>No DTM object exists yet (or any more).</summary>
        NotExisting,

        /// <summary>The DTM object is created and being initialized.</summary>
        ContainerCreated,

        /// <summary>The DTM runs and is offline.</summary>
        Offline,

        /// <summary>The DTM has a communication channel and may communicate.</summary>
        CommunicationAllowed,

        /// <summary>The DTM is online.</summary>
        Online,

        /// <summary>The DTM is being released.</summary>
        Closing,

        /// <summary>The DTM is released.</summary>
        Closed,
    }
}
