/*
 * XPath expressions that find identification elements by local name at any depth below the context
 * node, so they match whatever namespace prefix or nesting a document uses.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Paths of the FDT 1.2 device identification values.</summary>
    internal static class ElementPaths
    {
        internal const string ManufacturerId = ".//*[local-name()='ManufacturerId']";
        internal const string DeviceTypeId = ".//*[local-name()='DeviceTypeId']";
        internal const string BusProtocol = ".//*[local-name()='BusProtocol']";
        internal const string BusProtocolVersion = ".//*[local-name()='BusProtocolVersion']";
        internal const string SoftwareRevision = ".//*[local-name()='SoftwareRevision']";
        internal const string HardwareRevision = ".//*[local-name()='HardwareRevision']";
    }
}
