// Stand-in for the FDT 2 common components: request to connect to a device.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ConnectRequest : FdtDatatype<ConnectRequest>
    {
        [DataMember]
        public Guid ProtocolId { get; set; }
    }
}
