// Stand-in for the FDT 2 common components: raised when the DTM's data becomes modified or unmodified.
using System;

namespace Fdt.Dtm.DataAccess
{
    public delegate void ModifiedInDtmChangedEventHandler(Guid dtmSystemTag, bool modifiedInDtm);
}
