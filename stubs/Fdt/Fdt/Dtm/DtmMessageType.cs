// Stand-in for the FDT 2 common components: one message type a DTM understands.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmMessageType : FdtDatatype<DtmMessageType>
    {
        [DataMember]
        public string MsgType { get; set; }
    }
}
