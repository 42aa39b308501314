// Stand-in for the FDT 2 common components: answer to a subscribe request.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SubscribeResponse : FdtDatatype<SubscribeResponse>
    {
        [DataMember]
        public Guid CommunicationReference { get; set; }
    }
}
