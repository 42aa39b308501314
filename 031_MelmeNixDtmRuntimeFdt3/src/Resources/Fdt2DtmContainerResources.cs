namespace MelmeNix.DtmRuntime.Fdt3.Resources
{
    /// <summary>
    /// Resources of the FDT 3 runtime whose texts are not in this repository: each resource returns its own name.
    /// </summary>
    internal static class Fdt2DtmContainerResources
    {
        internal static string Fdt2DtmContainerErrorDuringAsyncStartDtm => nameof(Fdt2DtmContainerErrorDuringAsyncStartDtm);
    }
}
