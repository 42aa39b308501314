namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Names of the device catalogs scan results are matched against.</summary>
    internal static class FdtRegistry
    {
        internal const string SuperDeviceCatalogHart = "HART";
        internal const string SuperDeviceCatalogFF = "FF";
        internal const string SuperDeviceCatalogProfibus = "PROFIBUS";
    }
}
