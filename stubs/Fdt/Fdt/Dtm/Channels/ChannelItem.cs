// Stand-in for the FDT common components: an entry of a DTM's channel list (a channel or a group of channels).
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Channels
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    [KnownType(typeof(CommunicationChannelItem))]
    [KnownType(typeof(ModuleChannelGroup))]
    public abstract class ChannelItem : FdtDatatype<ChannelItem>
    {
        [DataMember]
        public string Id { get; set; }

        [DataMember]
        public string Label { get; set; }
    }
}
