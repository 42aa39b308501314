// Stand-in for the FDT 2 common components: the message types a DTM understands (assembly-qualified type names).
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmMessageTypes : FdtDatatype<DtmMessageTypes>
    {
        [DataMember]
        public FdtList<MessageType> RequestMessageTypes { get; set; } = new FdtList<MessageType>();

        [DataMember]
        public FdtList<MessageType> ResponseMessageTypes { get; set; } = new FdtList<MessageType>();

        [DataMember]
        public FdtList<MessageType> EventMessageTypes { get; set; } = new FdtList<MessageType>();
    }
}
