namespace MelmeNix.DtmRuntime.Fdt2.Resources
{
    /// <summary>
    ///   Formatted strings of the FDT 2 runtime's catalog builder. Their texts are not in this repository: each
    ///   resource returns its own name.
    /// </summary>
    internal static class ResourceFdt
    {
        internal static string CatalogBuilderLoadingSubProgressState(string dtmName, int deviceTypeIndex, int deviceTypeCount) => nameof(CatalogBuilderLoadingSubProgressState);
    }
}
