/*
 * Produces FDT 1.2 bus addresses from bus information XML, delegating to an inner provider when
 * that provider supports the protocol. Otherwise it parses the XML itself, reads the bus address
 * through XmlFunctions and builds a CustomBusAddressFdt1 that keeps the original XML. Because
 * IsProtocolSupported answers true for every protocol, this wrapper accepts any protocol id.
 */
using System;
using System.Linq;
using MelmeNix.Runtime.Callbacks;
using System.Xml;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt1;

namespace MelmeNix.DtmRuntime.Fdt1
{
    internal class CustomBusAddressProviderFdt1 : ICustomBusAddressProviderFdt1
    {
        private readonly ICustomBusAddressProviderFdt1 _customBusAddressProvider;


        public CustomBusAddressProviderFdt1(ICustomBusAddressProviderFdt1 provider)
        {
            _customBusAddressProvider = provider;
        }

        #region ICustomBusAddressProvider Members

        private bool ProtocolProviderSupported(Guid protocolId)
        {
            // A null inner provider counts as not supporting the protocol, so the local parsing
            // below is used.
            return ((_customBusAddressProvider != null) && _customBusAddressProvider.IsProtocolSupported(protocolId));
        }

        public ICustomBusAddress GetBusAddressForFdt1(Guid protocolId, string busInformation)
        {
            if (ProtocolProviderSupported(protocolId))
            {
                return _customBusAddressProvider.GetBusAddressForFdt1(protocolId, busInformation);
            }

            // These empty strings stay in place whenever loading or the address lookup fails or
            // finds nothing.
            string busAddress = "";
            string partialBusInfo = "";

            //try to parse to find busAddress information or XML is not valid
            try 
            {
                XmlNameTable ntable = new NameTable();
                XmlNamespaceManager nsResolver = new XmlNamespaceManager(ntable );

                // The default namespace and the FDT1BusInfo prefix map to the same namespace, so
                // lookups can use either form.
                nsResolver.AddNamespace(String.Empty, Fdt1BusInformation.NamespaceFdt1BusInformation);
                nsResolver.AddNamespace("FDT1BusInfo", Fdt1BusInformation.NamespaceFdt1BusInformation);
                nsResolver.AddNamespace("xsi", "http://www.hartcomm.org/fdtbase/datatypes/fdt-datatypes");

                XmlDocument busInformationDoc = new XmlDocument(ntable);
                // With no resolver, no external resources are fetched while the document loads.
                busInformationDoc.XmlResolver = null;

                // Malformed XML throws XmlException here. The empty catch below absorbs it, so the
                // method still returns an address with empty strings.
                busInformationDoc.LoadXml(busInformation);

                // read bus address from partial bus information
                BusAddress xmlBusAddress = XmlFunctions.GetBusAddressFromBusInformationNode(busInformationDoc.DocumentElement, nsResolver);


                if (xmlBusAddress != null)
                {
                    busAddress = xmlBusAddress.BusAddressString;
                    // Both the address and the partial information take the same BusAddressString
                    // value.
                    partialBusInfo = xmlBusAddress.BusAddressString;
                }
            }
            catch { }

            // The original bus information string is kept in every case, even when parsing failed.
            return new CustomBusAddressFdt1(protocolId, busAddress, partialBusInfo, busInformation);
        }

        public bool IsProtocolSupported(Guid protocolId)
        {
            return true;
        }

        #endregion
    }
}
