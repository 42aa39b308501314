// Stand-in for the FDT 2 common components: whether the device type is checked when going online.
namespace Fdt.Dtm
{
    public enum DeviceTypeCheckMode
    {
        Check,
        NoCheck,

        // FDT 3 names
        Strict,
        Compatible,
        RuntimeCheck,

        // FDT 1.2 name
        none = NoCheck
    }
}
