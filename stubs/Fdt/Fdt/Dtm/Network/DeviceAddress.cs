// Stand-in for the FDT 3 common components: the address of a device on a bus.
namespace Fdt.Dtm.Network
{
    public class DeviceAddress
    {
        public string Address { get; set; }
    }
}
