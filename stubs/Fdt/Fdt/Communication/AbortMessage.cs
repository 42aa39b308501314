// Stand-in for the FDT 2 common components: why a communication channel aborted a connection.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class AbortMessage : FdtDatatype<AbortMessage>
    {
        [DataMember]
        public Guid CommunicationReference { get; set; }
        [DataMember]
        public CommunicationError CommunicationError { get; set; }
        [DataMember]
        public FdtList<AbortDetails> Details { get; set; }
    }
}
