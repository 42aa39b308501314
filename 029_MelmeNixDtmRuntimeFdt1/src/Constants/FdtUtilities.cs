/*
 * Names for building and reading FDT 1.2.1 scan documents: the request root, its scan mode with
 * the refresh or allAddresses values, the bus category, the bounds of a bus address range, and the
 * resultState values a scan result reports.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Element, attribute and value names of the FDT 1.2.1 scan request and scan result documents.</summary>
    internal static class FdtUtilities
    {
        internal const string Fdt12_ScanRequest = "FDT";
        /// <summary>
        /// The attribute name that carries a default namespace; Fdt13_Version is the value it takes
        /// in a topology scan request.
        /// </summary>
        internal const string Fdt12_Version = "xmlns";
        internal const string Fdt13_Version = "x-schema:FDTTopologyScanRequestSchema.xml";
        internal const string Fdt12_Schema = "fdt";
        internal const string Fdt12_SchemaValue121 = "x-schema:FDTDataTypesSchema.xml";
        internal const string Fdt12_ProtocolScanInfo = "ScanMode";
        internal const string Fdt12_ProtocolScanInfoMode = "scanMode";
        internal const string Fdt12_ProtocolScanInfoMode_Refresh = "refresh";
        internal const string Fdt12_ProtocolScanInfoMode_Create = "allAddresses";
        internal const string Fdt12_ProtocolId = "fdt:busCategory";
        internal const string Fdt12_BusAddressRanges = "BusAddressRange";
        internal const string Fdt12_BusAddressMin = "busAddressBegin";
        internal const string Fdt12_BusAddressMax = "busAddressEnd";
        internal const string Fdt12_ResultState = "resultState";
        internal const string Fdt12_ResultState_Success = "success";
        internal const string Fdt12_ResultState_Warning = "warning";
        internal const string Fdt12_ResultState_Canceled = "canceled";
        /// <summary>
        /// Guid.ToString with "D" gives 32 hex digits in hyphenated groups without braces, unlike
        /// the braced "B" format of StringUtil.GuidFormat.
        /// </summary>
        internal const string GuidFormatPattern = "D";
    }
}
