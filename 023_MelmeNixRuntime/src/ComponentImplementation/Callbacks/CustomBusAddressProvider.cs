/*
 * Builds bus address objects that a DTM can display, sort and hand back, one kind for FDT 1.2
 * (holding the bus information XML) and one for FDT 2.0 (holding a DeviceAddress). The provider
 * first offers each request to an optional external provider. It only handles the request itself
 * when there is no external provider or that provider rejects the protocol id. For FDT 1.2 it
 * reads the address text out of the XML and falls back to "-" when that fails. For FDT 2.0 it
 * reuses the device address string as both display and sort address.
 */
using System;
using System.Xml;
using Fdt.Dtm.Network;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime.ComponentImplementation.Callbacks
{
    /// <summary>
    /// A bus address that is returned by the <see cref="CustomBusAddressProvider"/>.
    /// </summary>
    internal class CustomBusAddress : ICustomBusAddress
    {
        /// <summary>
        /// Set only by the FDT 2.0 constructor; stays null for FDT 1.2 addresses.
        /// </summary>
        private readonly DeviceAddress _deviceAddress;
        /// <summary>
        /// Set only by the FDT 1.2 constructor; stays null for FDT 2.0 addresses, so callers should
        /// check FdtVersion before choosing a getter.
        /// </summary>
        private readonly string _fdt1BusInformationXml;

        /// <summary>
        /// Constructor for FDT 1.2.
        /// </summary>
        public CustomBusAddress(Guid protocolId, string displayAddress, string sortAddress, string fdt1BusInformationXml)
        {
            _fdt1BusInformationXml = fdt1BusInformationXml;                
            SortAddress = sortAddress;
            DisplayAddress = displayAddress;
            ProtocolId = protocolId;
            FdtVersion = FDTVersion.FdtVersion12;
        }

        /// <summary>
        /// Constructor for FDT 2.0.
        /// </summary>
        public CustomBusAddress(Guid protocolId, string displayAddress, string sortAddress, DeviceAddress deviceAddress)
        {
            _deviceAddress = deviceAddress;
            SortAddress = sortAddress;
            DisplayAddress = displayAddress;
            ProtocolId = protocolId;
            FdtVersion = FDTVersion.FdtVersion2;
            
        }

        #region ICustomBusAddress Members

        public FDTVersion FdtVersion { get; private set; }

        /// <summary>
        /// Always throws NotSupportedException for this class; changing an address needs an
        /// ICustomBusAddressProvider passed in as the external provider, which then builds its own
        /// address objects.
        /// </summary>
        public void ChangeAddress(string address)
        {
            // This is called by the DTM, the frame has to provide an implementation
            // of this method. This requires that an implementation of the 
            // ICustomBusAddressProvider is provided.
            throw new NotSupportedException("ChangeAddress is not supported by the default custom bus address. The frame should provide its own implementation of ICustomBusAddressProvider.");
        }
        public string DisplayAddress { get; private set; }
        public string SortAddress { get; private set; }
        public Guid ProtocolId { get; private set; }

        public string GetFdt1BusInformationXml()
        {
            return _fdt1BusInformationXml;
        }

        public DeviceAddress GetFdt2DeviceAddress()
        {
            return _deviceAddress;
        }
        #endregion
    }

    /// <summary>
    /// Default implementation of the <see cref="ICustomBusAddressProvider"/> interface.
    /// </summary>
    internal class CustomBusAddressProvider : ICustomBusAddressProvider
    {
        private readonly ICustomBusAddressProvider _externalProvider;

        public CustomBusAddressProvider(ICustomBusAddressProvider externalProvider)
        {
            _externalProvider = externalProvider;
        }

        #region ICustomBusAddressProvider Members

        /// <summary>
        /// Default implementation for FDT 1.2
        /// </summary>
        public ICustomBusAddress GetBusAddressForFdt1(Guid protocolId, string protocolXmlDocument)
        {
            // Gives the external provider the whole request whenever it accepts the protocol id,
            // so none of the default parsing below runs.
            if(SupportedByExternal(protocolId))
            {
                return _externalProvider.GetBusAddressForFdt1(protocolId, protocolXmlDocument);
            }

            // Placeholders kept when parsing fails or no bus address is found, e.g. malformed XML
            // yields display and sort "-" while the raw XML is still stored.
            string displayAddress = "-";
            string sortAddress = "-";

            try
            {
                // get bus address
                NameTable nameTable = new NameTable();
                XmlNamespaceManager namespaceManager = new XmlNamespaceManager(nameTable);
                // The default prefix and "dtmParam" map to the same schema namespace.
                namespaceManager.AddNamespace(string.Empty, "x-schema:DTMParameterSchema.xml");
                namespaceManager.AddNamespace("dtmParam", "x-schema:DTMParameterSchema.xml");
                namespaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
                XmlDocument document = new XmlDocument(nameTable);
                // With no resolver, loading does not fetch external resources such as referenced
                // DTDs.
                document.XmlResolver = null;
                document.LoadXml(protocolXmlDocument);
                // DocumentElement is the bus information element, even when an XML
                // declaration or comment comes before it.
                XmlNode busProtocol = document.DocumentElement;
                BusAddress busAddress = XmlFunctions.GetBusAddressFromBusInformationNode(busProtocol, namespaceManager);

                // A null result leaves both addresses at "-".
                if (busAddress != null)
                {
                    displayAddress = busAddress.BusAddressString;
                    // Display and sort use the same string, so addresses sort by their text.
                    sortAddress = busAddress.BusAddressString;
                }
            }
            catch
            {
            }

            // Create address object
            return new CustomBusAddress(protocolId, displayAddress, sortAddress, protocolXmlDocument);
        }

        /// <summary>
        /// Default implementation for FDT 2.0
        /// </summary>
        public ICustomBusAddress GetBusAddressForFdt2(Guid protocolId, DeviceAddress deviceAddress)
        {
            // Same delegation rule as the FDT 1.2 path.
            if (SupportedByExternal(protocolId))
            {
                return _externalProvider.GetBusAddressForFdt2(protocolId, deviceAddress);
            }
            
            // Use the device address also for the sort/display address.
            return new CustomBusAddress(protocolId, deviceAddress.Address, deviceAddress.Address, deviceAddress);
        }

        /// <summary>
        /// Always true, so this default provider accepts every protocol.
        /// </summary>
        public bool IsProtocolSupported(Guid protocolId)
        {
            return true;
        }

        /// <summary>
        /// Returns false when no external provider was given.
        /// </summary>
        private bool SupportedByExternal(Guid protocolId)
        {
            return _externalProvider != null && _externalProvider.IsProtocolSupported(protocolId);
        }
        #endregion
    }
}
