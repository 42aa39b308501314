// Stand-in for the FDT 3 common components: the manifest of a DTM setup package.
namespace Fdt.Deployment
{
    public class DtmPackageManifest
    {
    }
}
