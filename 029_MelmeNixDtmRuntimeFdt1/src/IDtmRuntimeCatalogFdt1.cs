namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>The runtime catalog of the FDT 1.2 DTMs.</summary>
    internal interface IDtmRuntimeCatalogFdt1
    {
    }
}
