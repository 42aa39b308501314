// Stand-in for the FDT 2 common components: result of a device type check.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceTypeCheckResult : FdtDatatype<DeviceTypeCheckResult>
    {
    }
}
