// Stand-in for the FDT 3 common components: the error of a web user interface request.
namespace Fdt.Fits
{
    public class FdtFitsError
    {
        public int code { get; set; }

        public string message { get; set; }
    }
}
