using System;
using System.Xml;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Bus address of an FDT 1.2 DTM: the bus information XML it came from and the address as text.
    /// </summary>
    [Serializable]
    public class BusAddress
    {
        public BusAddress(string busInformationXml)
            : this(busInformationXml, string.Empty)
        {
        }

        public BusAddress(string busInformationXml, string busAddressString)
        {
            BusInformationXml = busInformationXml ?? string.Empty;
            BusAddressString = busAddressString ?? string.Empty;
        }

        public BusAddress(XmlDocument busInformation, string busAddressString)
            : this(busInformation != null ? busInformation.InnerXml : string.Empty, busAddressString)
        {
        }

        public string BusInformationXml { get; private set; }

        public string BusAddressString { get; private set; }

        /// <summary>Whether this address is the one in use.</summary>
        public bool IsActiveBusAddress { get; set; }

        public override string ToString()
        {
            return BusAddressString;
        }
    }
}
