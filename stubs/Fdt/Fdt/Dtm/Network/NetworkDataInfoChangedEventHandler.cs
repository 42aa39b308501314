// Stand-in for the FDT 2 common components: raised when a DTM's network data change.
using System;

namespace Fdt.Dtm.Network
{
    public delegate void NetworkDataInfoChangedEventHandler(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems);
}
