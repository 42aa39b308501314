// Stand-in for the FDT 3 common components: arguments a web user interface function is initialized with.
using System;

namespace Fdt.Fits
{
    public class DtmWebUiFunctionInitArguments
    {
        public string SystemTag { get; set; }

        public string InvokeId { get; set; }

        public int FunctionId { get; set; }

        public string AsyncId { get; set; }

        public bool ShowIdentificationArea { get; set; }

        public string InitData { get; set; }
    }
}
