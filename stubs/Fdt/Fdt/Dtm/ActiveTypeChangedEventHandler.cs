// Stand-in for the FDT 2 common components: raised when a DTM changes its active device type.
using System;

namespace Fdt.Dtm
{
    public delegate void ActiveTypeChangedEventHandler(Guid dtmSystemTag, TypeInfo newTypeInfo);
}
