// Stand-in for the FDT 2 common components: one identification value found by a scan.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceScanValue : FdtDatatype<DeviceScanValue>
    {
    }
}
