// Stand-in for the FDT 3 common components: a request of a web user interface to its DTM.
namespace Fdt.Fits
{
    public class FdtFitsRequest
    {
    }
}
