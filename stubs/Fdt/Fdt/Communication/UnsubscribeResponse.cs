// Stand-in for the FDT 2 common components: answer to an unsubscribe request.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class UnsubscribeResponse : FdtDatatype<UnsubscribeResponse>
    {
        [DataMember]
        public Guid CommunicationReference { get; set; }
    }
}
