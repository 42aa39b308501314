// Stand-in FDT 2 DTM: the channels (IChannels) of the stand-in DTM.
using System;
using System.Collections.Generic;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm.Channels;

namespace SimDtmFdt2
{
    /// <summary>
    /// One communication channel, "Device", to the simulated device.
    /// </summary>
    public sealed class SimChannels : IChannels
    {
        public const string DeviceChannelId = "Device";

        private readonly SimCommunicationChannel _channel;

        public SimChannels(SimDevice device)
        {
            _channel = new SimCommunicationChannel(device);
        }

        public event ChannelsChangedEventHandler ChannelsChanged;

        public CommunicationChannelInfo CommunicationChannelInfos
        {
            get
            {
                return new CommunicationChannelInfo
                {
                    ChannelItems = new FdtList<ChannelItem> { new CommunicationChannelItem { Id = DeviceChannelId, Label = "Simulated device" } }
                };
            }
        }

        public IEnumerable<KeyValuePair<string, ICommunicationChannel>> CommunicationChannels
        {
            get { return new[] { new KeyValuePair<string, ICommunicationChannel>(DeviceChannelId, _channel) }; }
        }
    }
}
