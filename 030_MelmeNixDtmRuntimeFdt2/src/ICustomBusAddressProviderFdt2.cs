using System;
using Fdt.Dtm.Network;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Supplies the bus addresses of FDT 2 DTMs: the caller may provide one for the protocols it supports.
    /// </summary>
    public interface ICustomBusAddressProviderFdt2 : ICustomBusAddressProvider
    {
        ICustomBusAddress GetBusAddressForFdt2(Guid protocolId, DeviceAddress oldAddress);
    }
}
