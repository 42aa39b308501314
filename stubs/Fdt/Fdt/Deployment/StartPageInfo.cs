// Stand-in for the FDT 3 common components: the start page of a web user interface for one language.
namespace Fdt.Deployment
{
    public class StartPageInfo
    {
    }
}
