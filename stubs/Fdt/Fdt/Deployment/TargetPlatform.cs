// Stand-in for the FDT 2 common components: the processor platform an assembly is built for.

namespace Fdt.Deployment
{
    public enum TargetPlatform
    {
        x86,
        x64
    }
}
