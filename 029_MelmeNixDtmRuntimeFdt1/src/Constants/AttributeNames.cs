/*
 * Attribute names of the FDT 1.2 device identification, together with the XML Schema instance
 * namespace and the prefix that goes with it.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Attribute names of the FDT 1.2 device identification.</summary>
    internal static class AttributeNames
    {
        /// <summary>
        /// This holds a prefix, not an attribute name, and pairs with the namespace on the next
        /// line.
        /// </summary>
        internal const string SchemaLocationAttribute = "xsi";
        internal const string XsdSchemaLocationNamespace2001 = "http://www.w3.org/2001/XMLSchema-instance";
        /// <summary>
        /// This name is qualified with the fdt prefix, so it only matches where that prefix is
        /// bound.
        /// </summary>
        internal const string FdtType = "fdt:type";
        internal const string ManufacturerId = "manufacturerId";
        internal const string DeviceTypeId = "deviceTypeId";
        internal const string BusProtocol = "busProtocol";
        internal const string BusProtocolVersion = "busProtocolVersion";
        internal const string ProtocolID = "protocolId";
        internal const string ProtocolCode = "protocolCode";
        internal const string SoftwareRevision = "softwareRevision";
        internal const string HardwareRevision = "hardwareRevision";
        internal const string SupportLevel = "supportLevel";
    }
}
