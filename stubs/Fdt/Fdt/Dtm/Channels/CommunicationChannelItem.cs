// Stand-in for the FDT common components: a communication channel in a DTM's channel list.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Channels
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class CommunicationChannelItem : ChannelItem
    {
    }
}
