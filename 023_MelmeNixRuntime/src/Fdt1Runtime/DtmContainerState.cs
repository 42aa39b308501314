namespace MelmeNix.Runtime.Fdt1Runtime
{
    /// <summary>
    /// Fdt1.2x DTMcontainer state machine values
    /// </summary>
    internal enum DtmContainerState
    {
        /// <summary>
        /// Once Disposed, the container is not expected to run again.
        /// </summary>
        Running,
        Disposed,
        /// <summary>
        /// While in this state, release requests from other callers must be refused.
        /// </summary>
        DisposeCurrentlyActive /// <summary>This flag controls whether the state machine is currently performing a calling back on the OEM side (container PrepareForReset(), CommStop() ...) and therefore must block any foreign release call.</summary>
    }
}
