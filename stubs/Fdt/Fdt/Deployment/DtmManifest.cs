// Stand-in for the FDT 3 common components: the deployment manifest of an installed DTM.
namespace Fdt.Deployment
{
    public class DtmManifest
    {
    }
}
