using System;
using Fdt.Datatypes;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3PhysicalTopologyAdapter : IPhysicalTopology
	{
		/// <summary>
		/// The End methods return nothing, so the caller sees only completion, or an exception from
		/// m_fdt3PhysicalTopology, which is not caught here.
		/// </summary>
		public void EndAddConnection(IAsyncResult ar)
		{
			m_fdt3PhysicalTopology.EndAddConnection(ar);
		}

		public void EndMoveConnection(IAsyncResult ar)
		{
			m_fdt3PhysicalTopology.EndMoveConnection(ar);
		}

		public void EndRemoveConnection(IAsyncResult ar)
		{
			m_fdt3PhysicalTopology.EndRemoveConnection(ar);
		}
	}
}
