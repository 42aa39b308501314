using System;
using System.Collections.Generic;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// The device identifications of the FDT 3 device types in the catalog; updates are staged and then confirmed or
    /// discarded.
    /// </summary>
    public interface IDeviceIdentInfoManagerFdt3
    {
        void AddDeviceIdents(IEnumerable<DeviceIdentInfo> deviceIdentInfos, Guid deviceTypeId, BusProtocol busProtocol);

        void AddDeviceIdent(DeviceIdentInfo deviceIdentInfo, Guid deviceTypeId, BusProtocol busProtocol);

        void ConfirmUpdate();

        void DiscardUpdate();

        List<DeviceIdentInfo> GetDeviceIdentInfoByCategory(Guid deviceTypeId, BusProtocol busProtocol);

        Guid GetDeviceTypeId(DeviceIdentInfo deviceIdentInfo);

        List<MatchingDeviceResult> MatchDeviceScanInfo(DeviceScanInfo scanInfo);
    }
}
