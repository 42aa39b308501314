/*
 * Builds the identification record of one scanned device from one XML element of an FDT 1.2 scan
 * result. The constructor keeps the element's outer XML and the caller's protocol string, then
 * fills each identification property from a child element. Each child is matched by local name,
 * and its value attribute is taken. BusAddress is copied from the address value at the end, so the
 * constructor must read IdAddress before that line.
 */
using System.Xml;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// One device an FDT 1.2 DTM found by scanning: an element of its scan result whose Id... children give the
    /// identification values (each in its value attribute).
    /// </summary>
    internal class ScanIdentificationInfo : IScanIdentificationInfo
    {
        public ScanIdentificationInfo(XmlDocument scanResult, XmlElement scanIdentification, string protocolInfo)
        {
            XmlScanIdentInfo = scanIdentification.OuterXml;
            ProtocolID = new SimpleIdentAttribute("ProtocolID", protocolInfo);
            IdAddress = Read(scanIdentification, "IdAddress");
            // The element names read here do not always match the property names: this one reads
            // IdBusProtocol, IdType reads IdTypeID, IdDeviceTag reads IdTag, and IdSupportLevel
            // reads IdDTMSupportLevel.
            IdBusProtocoll = Read(scanIdentification, "IdBusProtocol");
            IdBusProtocolVersion = Read(scanIdentification, "IdBusProtocolVersion");
            IdManufacturer = Read(scanIdentification, "IdManufacturer");
            IdType = Read(scanIdentification, "IdTypeID");
            IdSoftwareRevision = Read(scanIdentification, "IdSoftwareRevision");
            IdDeviceTag = Read(scanIdentification, "IdTag");
            IdHardwareRevision = Read(scanIdentification, "IdHardwareRevision");
            IdSerialNumber = Read(scanIdentification, "IdSerialNumber");
            IdSupportLevel = Read(scanIdentification, "IdDTMSupportLevel");
            // The string is copied once, here; after that BusAddress is its own settable property
            // and does not follow IdAddress.
            BusAddress = IdAddress.Value;
        }

        public SimpleIdentAttribute ProtocolID { get; set; }

        public SimpleIdentAttribute IdAddress { get; set; }

        public SimpleIdentAttribute IdBusProtocoll { get; set; }

        public SimpleIdentAttribute IdBusProtocolVersion { get; set; }

        public SimpleIdentAttribute IdManufacturer { get; set; }

        public SimpleIdentAttribute IdType { get; set; }

        public SimpleIdentAttribute IdSoftwareRevision { get; set; }

        public SimpleIdentAttribute IdDeviceTag { get; set; }

        public SimpleIdentAttribute IdHardwareRevision { get; set; }

        public SimpleIdentAttribute IdSerialNumber { get; set; }

        public SimpleIdentAttribute IdSupportLevel { get; set; }

        public ICustomIdentAttributes IdValues { get; set; }

        public string XmlScanIdentInfo { get; set; }

        public string BusAddress { get; set; }

        public configuredStateEnum ConfiguredState { get; set; }

        public CommunicationError ComError { get; private set; }

        private static SimpleIdentAttribute Read(XmlElement scanIdentification, string name)
        {
            // Matching on local-name() ignores the namespace prefix, so both <IdAddress
            // value="5"/> and <fdt:IdAddress value="5"/> give "5". Only the first matching direct
            // child counts.
            var element = scanIdentification.SelectSingleNode("*[local-name()='" + name + "']") as XmlElement;
            // A missing child gives an empty value. A child without a value attribute also gives
            // an empty value, because GetAttribute returns the empty string.
            return new SimpleIdentAttribute(name, element == null ? string.Empty : element.GetAttribute("value"));
        }
    }
}
