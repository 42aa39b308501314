// Stand-in for the FDT 2 common components: request to end a subscription.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class UnsubscribeRequest : FdtDatatype<UnsubscribeRequest>
    {
        [DataMember]
        public Guid CommunicationReference { get; set; }
    }
}
