// Stand-in FDT 2 DTM: the channels (IChannels) of the stand-in communication DTM.
using System.Collections.Generic;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm.Channels;

namespace SimDtmFdt2
{
    /// <summary>
    /// One communication channel, "SimBus", the simulated bus.
    /// </summary>
    public sealed class SimBusChannels : IChannels
    {
        private readonly SimBusChannel _channel;

        public SimBusChannels(SimBusChannel channel)
        {
            _channel = channel;
        }

        public event ChannelsChangedEventHandler ChannelsChanged;

        public CommunicationChannelInfo CommunicationChannelInfos
        {
            get
            {
                return new CommunicationChannelInfo
                {
                    ChannelItems = new FdtList<ChannelItem> { new CommunicationChannelItem { Id = SimBusChannel.ChannelId, Label = "Simulated bus" } }
                };
            }
        }

        public IEnumerable<KeyValuePair<string, ICommunicationChannel>> CommunicationChannels
        {
            get { return new[] { new KeyValuePair<string, ICommunicationChannel>(SimBusChannel.ChannelId, _channel) }; }
        }
    }
}
