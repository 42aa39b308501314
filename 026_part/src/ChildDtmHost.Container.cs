using MelmeNix.DtmRuntime;

/// <summary>
/// The other half of the child DTM host: the FDT 1.2 DTM it presents to FDT 2.
/// </summary>
internal sealed partial class ChildDtmHost
{
    /// <summary>The container of the FDT 1.2 DTM; null once the last reference to the host is released.</summary>
    private IDtmContainerFdt1 Fdt1DtmContainer { get; set; }
}
