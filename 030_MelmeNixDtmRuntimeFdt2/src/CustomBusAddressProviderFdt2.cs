using System;
using Fdt.Dtm.Network;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Routes address requests to the external provider when it supports the protocol, and otherwise builds a default
    /// address from the old one (written like the FDT 3 runtime's CustomBusAddressProviderFdt3, which is adapted from
    /// this class).
    /// </summary>
    internal class CustomBusAddressProviderFdt2 : ICustomBusAddressProviderFdt2
    {
        private readonly ICustomBusAddressProviderFdt2 m_externalAddressProvider;

        public CustomBusAddressProviderFdt2(ICustomBusAddressProviderFdt2 externalAddressProvider)
        {
            m_externalAddressProvider = externalAddressProvider;
        }

        public ICustomBusAddress GetBusAddressForFdt2(Guid protocolId, DeviceAddress oldAddress)
        {
            if (m_externalAddressProvider != null && m_externalAddressProvider.IsProtocolSupported(protocolId))
            {
                return m_externalAddressProvider.GetBusAddressForFdt2(protocolId, oldAddress);
            }

            // Fallback: the old address string is used as both address and designator.
            return new CustomBusAddressFdt2(protocolId, oldAddress.Address, oldAddress.Address);
        }

        /// <summary>
        /// Always true, so callers always reach GetBusAddressForFdt2, which applies the fallback itself.
        /// </summary>
        public bool IsProtocolSupported(Guid protocolId)
        {
            return true;
        }
    }
}
