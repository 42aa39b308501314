// Stand-in for the FDT common components: a group of the channels of one module in a DTM's channel list.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Channels
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ModuleChannelGroup : ChannelItem
    {
        [DataMember]
        public FdtList<ChannelItem> ChannelItems { get; set; }
    }
}
