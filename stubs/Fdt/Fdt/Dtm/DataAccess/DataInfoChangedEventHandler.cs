// Stand-in for the FDT 2 common components: raised when data items of a DTM change.
using System;

namespace Fdt.Dtm.DataAccess
{
    public delegate void DataInfoChangedEventHandler(Guid dtmSystemTag, FdtList<IdReference> changedAccessibleData);
}
