using MelmeNix.Runtime.Utilities;
using Fdt;
using Fdt.Datatypes;
using Fdt.Dtm.Network;
using NetworkArea = Fdt.Datatypes.Network.NetworkArea;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3NetworkDataAdapter : INetworkData
	{
	}
}
