// Stand-in for the FDT 2 common components: raised when a DTM's process data change.
using System;

namespace Fdt.Dtm.IO
{
    public delegate void ProcessDataChangedEventHandler(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos);
}
