namespace MelmeNix.DtmRuntime.Fdt3
{
    internal interface IDtmRuntimeCatalogFdt3
    {
    }
}
