// Stand-in for the FDT 2 common components: raised when a DTM's functions change.
using System;

namespace Fdt.Dtm.Functions
{
    public delegate void FunctionsChangedEventHandler(Guid dtmSystemTag, FunctionInfo functions);
}
