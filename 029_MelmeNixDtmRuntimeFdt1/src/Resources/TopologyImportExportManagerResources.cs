namespace MelmeNix.DtmRuntime.Fdt1.Resources
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (TopologyImportExportManagerResources). The texts are not part of the sources: each resource returns its own
    /// name.
    /// </summary>
    internal static class TopologyImportExportManagerResources
    {
        internal static string ImportExportXML005 => nameof(ImportExportXML005);
        internal static string ImportExportXML007 => nameof(ImportExportXML007);
    }
}
