// Stand-in for the FDT 2 common components: one request telegram to a device.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class TransactionRequest : FdtDatatype<TransactionRequest>
    {
        [DataMember]
        public string Id { get; set; }
        [DataMember]
        public byte[] Data { get; set; }
    }
}
