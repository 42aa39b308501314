// Stand-in for the FDT 3 common components: a value of a device identification with its match rule.
namespace Fdt.Dtm
{
    public class DeviceIdentValue<T>
    {
    }
}
