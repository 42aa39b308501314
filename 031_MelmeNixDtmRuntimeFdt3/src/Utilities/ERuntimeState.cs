using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// The states of a DTM container that the FDT 3 runtime compares DTM states with (by their order).
    /// </summary>
    internal static class ERuntimeState
    {
        /// <summary>The DTM is configured for communication (may communicate) or has gone on from there (online).</summary>
        public const DTMStateEnum Configured = DTMStateEnum.CommunicationAllowed;
    }
}
