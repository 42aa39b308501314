// Stand-in for the FDT 2 common components: level of a trace message.
using System;

namespace Fdt.Frame
{
    [Flags]
    public enum TraceEventType
    {
        Critical = 1,
        Error = 2,
        Warning = 4,
        Information = 8,
        Verbose = 16,
        Info = Information,

        // FDT 2 names
        Disabled = 0,
        ExceptionToDisplay = 32,
        All = Critical | Error | Warning | Information | Verbose | ExceptionToDisplay
    }
}
