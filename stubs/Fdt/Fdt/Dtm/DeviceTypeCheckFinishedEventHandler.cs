// Stand-in for the FDT 2 common components: raised when a device type check has finished.
using System;

namespace Fdt.Dtm
{
    public delegate void DeviceTypeCheckFinishedEventHandler(Guid dtmSystemTag, DeviceTypeCheckResult deviceTypeCheckResult);
}
