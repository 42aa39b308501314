// Stand-in for the FDT 2 common components: the communication channels of a DTM.
using System.Collections.Generic;
using Fdt.Communication;

namespace Fdt.Dtm.Channels
{
    public interface IChannels
    {
        event ChannelsChangedEventHandler ChannelsChanged;
        CommunicationChannelInfo CommunicationChannelInfos { get; }
        IEnumerable<KeyValuePair<string, ICommunicationChannel>> CommunicationChannels { get; }
    }
}
