// Stand-in for the FDT 2 common components: one message type, by its assembly-qualified type name.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class MessageType : FdtDatatype<MessageType>
    {
        [DataMember]
        public string MsgType { get; set; }
    }
}
