/*
 * Names and XPath selectors for reading an FDT 1.2 topology import/export document. The selectors
 * use the topology and fdt prefixes, so both must be bound to namespaces before they are
 * evaluated.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Names of the FDT 1.2 topology import/export document.</summary>
    internal static class FDTXmlDef
    {
        internal const string FdtUriV12 = "x-schema:FDTTopologyImportExportSchema.xml";
        internal const string ImportExport = "DTMNode";
        internal const string DtmDataset = "Dataset";
        /// <summary>
        /// Matches only StatusInfoXTMZero elements that carry a CommDTMProgId attribute, which is
        /// named on the next line.
        /// </summary>
        internal const string ProgIdXPathSelector = ".//topology:StatusInfoXTMZero[@CommDTMProgId]";
        internal const string ProgIdAttributeName = "CommDTMProgId";
        internal const string GuidUniqueIdXPathSelector = ".//fdt:DeviceInfo/fdt:UniqueId";
        internal const string GuidValueAttributeName = "value";
        internal const string ChildDtmInstantiationXPathSelector = ".//fdt:ChildDtmInstantiation";
        internal const string ChildDtmInfoFactoryStringXPathSelector = ".//fdt:ChildDtmInfo";
        internal const string ProtocolNameAttributeName = "protocolName";
        /// <summary>
        /// Unlike the .// selectors, this begins with a single slash, so on its own it would select
        /// from the document root.
        /// </summary>
        internal const string SlaveAddressXPathSelector = "/fdt:SlaveAddress";
        internal const string IefIdAttributeName = "iefId";
    }
}
