// Stand-in for the FDT 2 common components: the status a device reports.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceStatus : FdtDatatype<DeviceStatus>
    {
        [DataMember]
        public string StatusText { get; set; }
    }
}
