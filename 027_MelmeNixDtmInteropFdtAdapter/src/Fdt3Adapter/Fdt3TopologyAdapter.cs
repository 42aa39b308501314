/*
 * Forwards frame topology operations to m_fdt3Topology. Most methods pass arguments and
 * IAsyncResult values straight through. EndAddChild returns the wrapped object's Guid. EndGetDtm
 * wraps the DTM it receives in an adapter.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using Fdt.Frame;
using Fdt.Datatypes;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3TopologyAdapter : ITopology
	{
		public Guid EndAddChild(IAsyncResult ar)
		{
			return m_fdt3Topology.EndAddChild(ar);
		}

		public IAsyncResult BeginRepositionChild(Guid childId, Guid newParentId, AsyncCallback callback, object state)
		{
			return m_fdt3Topology.BeginRepositionChild(childId, newParentId, callback, state);
		}

		public void EndRepositionChild(IAsyncResult ar)
		{
			m_fdt3Topology.EndRepositionChild(ar);
		}

		public void EndRemoveChild(IAsyncResult ar)
		{
			m_fdt3Topology.EndRemoveChild(ar);
		}

		public void EndMoveChild(IAsyncResult ar)
		{
			m_fdt3Topology.EndMoveChild(ar);
		}

		public IAsyncResult BeginGetDtm(Guid componentId, AsyncCallback callback, object state)
		{
			return m_fdt3Topology.BeginGetDtm(componentId, callback, state);
		}

		/// <summary>
		/// A new Fdt3DtmProxyAdapter is created on every call, so two calls for the same component
		/// give distinct adapter objects.
		/// </summary>
		public IDtmProxy EndGetDtm(IAsyncResult ar)
		{
			return new Fdt3DtmProxyAdapter(m_fdt3Topology.EndGetDtm(ar));
		}
	}
}
