// Stand-in for the FDT 3 common components: the manifest of a DTM's web user interfaces.
namespace Fdt.Deployment
{
    public class DtmWebUiManifest
    {
    }
}
