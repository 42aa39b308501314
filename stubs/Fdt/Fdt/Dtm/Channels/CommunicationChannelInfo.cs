// Stand-in for the FDT 2 common components: description of a DTM's communication channels.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Channels
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class CommunicationChannelInfo : FdtDatatype<CommunicationChannelInfo>
    {
        [DataMember]
        public FdtList<ChannelItem> ChannelItems { get; set; }
    }
}
