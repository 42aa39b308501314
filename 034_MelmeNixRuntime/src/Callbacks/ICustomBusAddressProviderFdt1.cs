/*
 * Adds an FDT1 lookup that resolves a bus address from a protocol GUID and its protocol XML.
 */
using System;

namespace MelmeNix.Runtime.Callbacks
{
    public interface ICustomBusAddressProviderFdt1 : ICustomBusAddressProvider
    {
        ICustomBusAddress GetBusAddressForFdt1(Guid protocolId, string protocolXmlDocument);
    }
}
