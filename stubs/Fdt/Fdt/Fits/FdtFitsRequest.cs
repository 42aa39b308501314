// Stand-in for the FDT 3 common components: a request of a web user interface to its DTM (a JSON-RPC request).
namespace Fdt.Fits
{
    public class FdtFitsRequest
    {
        public string id { get; set; }

        public string method { get; set; }

        public object @params { get; set; }
    }
}
