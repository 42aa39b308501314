// Stand-in for the FDT 3 common components: level of a trace message of a web user interface.
using System;

namespace Fdt.Fits
{
    [Flags]
    public enum WebTraceLevel
    {
        Verbose = 1,
        Message = 2,
        Warning = 4,
        Error = 8,
        CommunicationError = 16,
        CommunicationErrorDetail = 32
    }
}
