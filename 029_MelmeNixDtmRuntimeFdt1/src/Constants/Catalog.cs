namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Catalog namespace of the FDT 1.2 device identification.</summary>
    internal static class Catalog
    {
        internal const string CatNamespacePrefix = "cat";
        internal const string CatNamespace = "x-schema:FDTCatalogueSchema.xml";
    }
}
