using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class ChannelsAdapter : Fdt.Dtm.Channels.IChannels
    {
    }
}
