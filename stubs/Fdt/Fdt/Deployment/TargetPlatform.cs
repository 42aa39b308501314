// Stand-in for the FDT 2 common components: the processor platform an assembly is built for.

namespace Fdt.Deployment
{
    public enum TargetPlatform
    {
        x86,
        x64,

        // FDT 2 names
        x32Bit = x86,
        Win32 = x86,
        x64Bit = x64,
        X64 = x64,
        AutomaticPlatformSelection,
        ARM
    }
}
