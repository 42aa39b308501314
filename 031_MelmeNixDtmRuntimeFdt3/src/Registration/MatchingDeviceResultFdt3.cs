using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    /// <summary>
    /// A catalog device identification that fits the scan information of an FDT 3 device.
    /// </summary>
    internal class MatchingDeviceResultFdt3 : Fdt2MatchingDeviceResult
    {
        public MatchingDeviceResultFdt3(DeviceIdentMatchResult matchResult, DeviceScanInfo scanInfo, DeviceIdentInfo deviceIdentInfo, IDeviceIdentificationEntry deviceIdentificationEntry)
            : base(matchResult, scanInfo, deviceIdentInfo, deviceIdentificationEntry)
        {
        }

        public IDeviceIdentificationEntry DeviceIdentificationEntry => DeviceIdentification;
    }
}
