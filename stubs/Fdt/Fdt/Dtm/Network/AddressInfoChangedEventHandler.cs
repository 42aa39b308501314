// Stand-in for the FDT 2 common components: raised when a DTM's device addresses change.
using System;

namespace Fdt.Dtm.Network
{
    public delegate void AddressInfoChangedEventHandler(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses);
}
