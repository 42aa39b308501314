/*
 * Prefix and namespace pairs to bind in a namespace manager before running XPath over FDT 1.2
 * documents; fdt, xsi and xsd each pair with the namespace constant that follows them.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Prefixes and namespaces of the FDT 1.2 documents a DTM proxy reads and writes.</summary>
    internal static class Fdt1Namespaces
    {
        internal const string FdtPrefix = "fdt";
        internal const string FdtNamespace = "x-schema:FDTDataTypesSchema.xml";
        internal const string FdtDeviceNamespace = "x-schema:DTMDeviceStatusSchema.xml";
        internal const string FdtResultNamespace = "x-schema:DTMDocumentationSchema.xml";
        internal const string XsiPrefix = "xsi";
        internal const string XsiNamespace = "http://www.w3.org/2001/XMLSchema-instance";
        internal const string XsdPrefix = "xsd";
        internal const string XsdNamespace = "http://www.w3.org/2001/XMLSchema";
    }
}
