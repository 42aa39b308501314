using System;
using Fdt.Dtm.Network;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Supplies the bus addresses of FDT 3 DTMs: the caller may provide one for the protocols it supports.
    /// </summary>
    public interface ICustomBusAddressProviderFdt3
    {
        ICustomBusAddress GetBusAddressForFdt3(Guid protocolId, DeviceAddress oldAddress);

        bool IsProtocolSupported(Guid protocolId);
    }
}
