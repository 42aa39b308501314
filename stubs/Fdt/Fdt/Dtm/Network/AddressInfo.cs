// Stand-in for the FDT 2 common components: the bus address of a device for one protocol.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm.Network
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class AddressInfo : FdtDatatype<AddressInfo>
    {
        [DataMember]
        public Guid ProtocolId { get; set; }

        [DataMember]
        public FdtList<DeviceAddress> DeviceAddresses { get; set; }
    }
}
