// Stand-in for the FDT 2 common components: what a scan found about one device.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceScanInfo : FdtDatatype<DeviceScanInfo>
    {
        [DataMember]
        public Guid ProtocolId { get; set; }
    }
}
