// Stand-in for the FDT 3 common components: the answer of a DTM to a web user interface request (a JSON-RPC
// response).
namespace Fdt.Fits
{
    public class FdtFitsResponse
    {
        public string id { get; set; }

        public object result { get; set; }

        public FdtFitsError error { get; set; }
    }
}
