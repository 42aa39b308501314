using System;
using System.Collections.Generic;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// The device identifications of the FDT 2 device types in the catalog; updates are staged and then confirmed or
    /// discarded.
    /// </summary>
    public interface IDeviceIdentInfoManagerFdt2
    {
        void AddDeviceIdents(IEnumerable<DeviceIdentInfo> deviceIdents, Guid deviceTypeId, BusProtocol busProtocol);

        void AddDeviceIdent(DeviceIdentInfo deviceIdent, Guid deviceTypeId, BusProtocol busProtocol);

        void ConfirmUpdate();

        void DiscardUpdate();

        List<DeviceIdentInfo> GetDeviceIdentInfoByCategory(Guid deviceTypeId, BusProtocol busProtocol);

        Guid GetDeviceTypeId(DeviceIdentInfo deviceIdent);

        List<MatchingDeviceResult> MatchDeviceScanInfo(DeviceScanInfo scanInfo);
    }
}
