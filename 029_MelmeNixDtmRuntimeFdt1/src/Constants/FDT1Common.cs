namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Namespace of the FDT 1.2 project topology.</summary>
    internal static class FDT1Common
    {
        internal const string FDTCommonProjectTopologyNamespaceUri = "x-schema:FDTTopologyImportExportSchema.xml";
    }
}
