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
        public string Id { get; set; }
        [DataMember]
        public byte[] Data { get; set; }
        /// <summary>The error of a transaction that failed (null for an answered one).</summary>
        [DataMember]
        public CommunicationError ErrorInformation { get; set; }
    }
}
