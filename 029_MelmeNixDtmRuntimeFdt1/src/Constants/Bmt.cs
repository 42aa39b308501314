namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Block type namespace of the FDT 1.2 device identification.</summary>
    internal static class Bmt
    {
        internal const string BmtNamespacePrefix = "btm";
        internal const string BmtNamespace = "x-schema:BtmDataTypesSchema.xml";
    }
}
