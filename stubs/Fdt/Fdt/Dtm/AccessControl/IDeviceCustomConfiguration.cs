// Stand-in for the FDT 2 common components: custom configuration of the device data.

namespace Fdt.Dtm.AccessControl
{
    public interface IDeviceCustomConfiguration : ICustomConfiguration
    {
    }
}
