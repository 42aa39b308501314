namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// The FDT 3 part of the DTM catalog.
    /// </summary>
    internal interface IDtmRuntimeCatalogFdt3 : IDtmRuntimeCatalog
    {
    }
}
