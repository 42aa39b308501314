// Stand-in for the FDT 2 common components: request to subscribe to device data.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SubscribeRequest : FdtDatatype<SubscribeRequest>
    {
        [DataMember]
        public Guid CommunicationReference { get; set; }
    }
}
