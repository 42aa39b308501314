// Stand-in for the FDT 2 common components: request to disconnect from a device.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DisconnectRequest : FdtDatatype<DisconnectRequest>
    {
        [DataMember]
        public Guid CommunicationReference { get; set; }
    }
}
