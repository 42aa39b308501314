using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// A device type of the catalog whose device identification fits a device found by a scan, with the catalog's
    /// identification entry it was matched with.
    /// </summary>
    internal class MatchingDeviceResultFdt2 : Fdt2MatchingDeviceResult
    {
        public MatchingDeviceResultFdt2(DeviceIdentMatchResult matchResult, DeviceScanInfo scanInfo, DeviceIdentInfo deviceIdentInfo, IDeviceIdentificationEntry deviceIdentificationEntry)
            : base(matchResult, scanInfo, deviceIdentInfo, deviceIdentificationEntry)
        {
        }

        public IDeviceIdentificationEntry DeviceIdentificationEntry => DeviceIdentification;
    }
}
