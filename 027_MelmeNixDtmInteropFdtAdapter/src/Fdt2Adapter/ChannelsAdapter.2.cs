/*
 * Forwards channel queries to an external channels object. The caller's callback is wrapped in a
 * ChannelsCallbackAdapter that also receives the rights policy, and the begin and end calls are
 * handed to Do.Push as two lambdas.
 */
using Fdt.Communication;
using Fdt.Dtm.Channels;
using MelmeNix.DtmInterop.AdapterLib;
using FdtChannel = Fdt.Dtm.Channels.Channel;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ChannelsAdapter : IChannels
    {
        public void QueryChannels(ChannelsCallback queryChannelsCallback)
        {
            Do.Push(asyncCb => _externalChannels.BeginQueryChannels(new ChannelsCallbackAdapter(queryChannelsCallback, _rightsPolicy).ReceiveChannels, asyncCb),
                result => _externalChannels.EndQueryChannels(result));
        }
    }
}
