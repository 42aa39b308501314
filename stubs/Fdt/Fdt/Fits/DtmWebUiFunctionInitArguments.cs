// Stand-in for the FDT 3 common components: arguments a web user interface function is initialized with.
namespace Fdt.Fits
{
    public class DtmWebUiFunctionInitArguments
    {
    }
}
