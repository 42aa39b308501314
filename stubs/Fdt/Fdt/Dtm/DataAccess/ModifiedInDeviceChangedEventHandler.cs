// Stand-in for the FDT 2 common components: raised when the device's data becomes modified or unmodified.
using System;

namespace Fdt.Dtm.DataAccess
{
    public delegate void ModifiedInDeviceChangedEventHandler(Guid dtmSystemTag, bool modifiedInDevice);
}
