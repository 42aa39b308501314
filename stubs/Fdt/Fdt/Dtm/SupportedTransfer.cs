// Stand-in for the FDT 2 common components: which parameter transfers a DTM supports online.
using System;

namespace Fdt.Dtm
{
    [Flags]
    public enum SupportedTransfer
    {
        None = 0,
        Upload = 1,
        Download = 2,

        // FDT 3 names
        Input = Upload,
        Output = Download,
        InputOutput = Upload | Download,

        // FDT 2 names
        NoTransfer = None,
        ParameterUpload = Upload,
        ParameterDownload = Download,
        AllTransfers = Upload | Download,

        // FDT 1.2 names
        none = None,
        upload = Upload,
        download = Download
    }
}
