// Stand-in for the FDT common components: the manifest of an installed protocol (its assembly of protocol types).
namespace Fdt.Deployment
{
    public class ProtocolManifest
    {
    }
}
