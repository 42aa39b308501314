// Stand-in for the FDT 2 common components: raised when a DTM's channels change.
using System;

namespace Fdt.Dtm.Channels
{
    public delegate void ChannelsChangedEventHandler(Guid dtmSystemTag, CommunicationChannelInfo channelInfo);
}
