// Stand-in for the FDT 2 common components: raised when a process image changes.
using System;

namespace Fdt.Dtm.ProcessImage
{
    public delegate void ProcessImageChangedEventHandler(Guid dtmSystemTag, string masterId, FdtList<IdReference> changedProcessImageItems);
}
