namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class NetworkDataAdapter : Fdt.Dtm.Network.INetworkData
    {
    }
}
