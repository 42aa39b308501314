// Stand-in for the FDT 2 common components: raised when the cached device status changes.
using System;

namespace Fdt.Dtm
{
    public delegate void DeviceStatusChangedEventHandler(Guid dtmSystemTag, DeviceStatus newDeviceStatus);
}
