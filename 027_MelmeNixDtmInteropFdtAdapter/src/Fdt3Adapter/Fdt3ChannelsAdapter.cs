namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3ChannelsAdapter : Fdt.Dtm.Channels.IChannels
    {
    }
}
