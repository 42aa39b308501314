// Stand-in for the FDT 3 common components: the answer of a DTM to a web user interface request.
namespace Fdt.Fits
{
    public class FdtFitsResponse
    {
    }
}
