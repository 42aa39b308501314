namespace MelmeNix.DtmRuntime.Fdt1.Resources
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (DtmImportExportDataResources). The texts are not part of the sources: each resource returns its own
    /// name.
    /// </summary>
    internal static class DtmImportExportDataResources
    {
        internal static string InvalidXmlExceptionNoTagDefined => nameof(InvalidXmlExceptionNoTagDefined);
        internal static string InvalidXmlExceptionNoValidDeviceTypeInformationDefined => nameof(InvalidXmlExceptionNoValidDeviceTypeInformationDefined);
        internal static string InvalidXmlExceptionNoValidXmlAccordingFdtTopologyImportExportSchema => nameof(InvalidXmlExceptionNoValidXmlAccordingFdtTopologyImportExportSchema);
    }
}
