// Stand-in for the FDT 2 common components: the address of a child device.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceAddressInfo : FdtDatatype<DeviceAddressInfo>
    {
    }
}
