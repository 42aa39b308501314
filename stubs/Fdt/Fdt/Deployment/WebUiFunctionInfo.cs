// Stand-in for the FDT 3 common components: a web user interface function of a DTM's web UI manifest.
namespace Fdt.Deployment
{
    public class WebUiFunctionInfo
    {
    }
}
