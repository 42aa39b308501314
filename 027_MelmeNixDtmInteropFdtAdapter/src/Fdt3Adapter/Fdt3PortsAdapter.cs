/*
 * Starts a port-info request on m_fdt3Ports. It passes the completion callback and state through
 * unchanged and returns the wrapped object's IAsyncResult.
 */
using System;

using Fdt.Datatypes.Network;
using PortArea = Fdt.Datatypes.Network.PortArea;
using Fdt.Dtm.Network;
using Fdt;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3PortsAdapter : IPorts
	{
		public IAsyncResult BeginGetPortInfo(AsyncCallback callback, object state)
		{
			return m_fdt3Ports.BeginGetPortInfo(callback, state);
		}
	}
}
