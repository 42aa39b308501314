/*
 * Resolves FDT3 bus addresses through an optional external provider. Protocols that the external
 * provider reports as supported are delegated to it. All other protocols get a
 * CustomBusAddressFdt3 built from the old device address. Because of this fallback, the public
 * support check accepts every protocol.
 */
using System;
using MelmeNix.Runtime.Callbacks;
using Fdt.Dtm.Network;

namespace MelmeNix.DtmRuntime.Fdt3
{
    internal class CustomBusAddressProviderFdt3 : ICustomBusAddressProviderFdt3
    {
        private readonly ICustomBusAddressProviderFdt3 m_externalAddressProvider;

        public CustomBusAddressProviderFdt3(ICustomBusAddressProviderFdt3 externalAddressProvider)
        {
            m_externalAddressProvider = externalAddressProvider;
        }

        public ICustomBusAddress GetBusAddressForFdt3(Guid protocolId, DeviceAddress oldAddress)
        {
            if(IsProtocolSupportedInternal(protocolId))
            {
                return m_externalAddressProvider.GetBusAddressForFdt3(protocolId, oldAddress);                
            }
            else
            {
                // The old address string is used as both address and designator, and the old
                // DeviceAddress is kept for GetFdt3DeviceAddress.
                return new CustomBusAddressFdt3(protocolId, oldAddress.Address, oldAddress.Address, oldAddress);
            }
        }

        public bool IsProtocolSupported(Guid protocolId)
        {
            return true;
        }

        private bool IsProtocolSupportedInternal(Guid protocolId)
        {
            // With no external provider, no protocol is delegated and every address takes the
            // fallback path.
            if (m_externalAddressProvider == null)
            {
                return false;
            }

            return m_externalAddressProvider.IsProtocolSupported(protocolId);
        }
    }
}
