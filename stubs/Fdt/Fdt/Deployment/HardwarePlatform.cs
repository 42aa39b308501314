// Stand-in for the FDT 2 common components: the hardware platforms an assembly of a DTM runs on.
namespace Fdt.Deployment
{
    public enum HardwarePlatform
    {
        x86,
        x64,
        Both
    }
}
