// Stand-in for the FDT 2 common components: base of the answers a communication channel gives to a transaction.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class TransactionResponse : FdtDatatype<TransactionResponse>
    {
        [DataMember]
        public Guid CommunicationReference { get; set; }
        [DataMember]
        public byte[] Data { get; set; }
    }
}
