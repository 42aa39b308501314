using MelmeNix.DtmRuntime;

/// <summary>
/// The other half of the communicator: the FDT 1.2 communication channel it forwards to.
/// </summary>
internal sealed partial class FdtCommunicator
{
    /// <summary>The channel container of the FDT 1.2 communication DTM (its label, protocols and channel).</summary>
    private ICommChannelContainerFdt1 CommChannelContainer { get; set; }
}
