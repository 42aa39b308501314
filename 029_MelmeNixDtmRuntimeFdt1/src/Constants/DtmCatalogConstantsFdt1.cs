namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>File extensions and names of the schemas FDT 1.2 DTMs install.</summary>
    internal static class DtmCatalogConstantsFdt1
    {
        internal const string XddSchemaExtension10 = "xdr";
        internal const string XsdSchemaExtension = "xsd";
        internal const string XsdSchemaDefaultNamespace = "http://www.w3.org/2001/XMLSchema";
        internal const string XsdSchemaFeature = "fdt";
    }
}
