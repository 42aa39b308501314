// Stand-in FDT 1.2 DTMs: the channel collection (IFdtChannelCollection) of the communication DTM.
using System.Collections;
using Ralronex.Fdt100;

namespace SimDtmFdt1
{
    /// <summary>The one channel of the communication DTM, by index 0 or by its id.</summary>
    public sealed class SimBus1Channels : IFdtChannelCollection
    {
        private readonly SimBus1Channel channel;

        public SimBus1Channels(SimBus1Channel channel)
        {
            this.channel = channel;
        }

        public int Count
        {
            get { return 1; }
        }

        public IFdtChannel get_Item(ref object pvarIndex)
        {
            return Equals(pvarIndex, 0) || Equals(pvarIndex, SimBus1Channel.ChannelId) ? channel : null;
        }

        public IEnumerator GetEnumerator()
        {
            return new[] { channel }.GetEnumerator();
        }
    }
}
