/*
 * Forwards sub-topology child validation and notification calls to m_fdt3SubTopology as Begin/End
 * pairs. The validation End methods for add, reposition and remove return the wrapped object's
 * boolean verdict. The notification End methods for added, repositioned and removed return
 * nothing. Ids, callbacks, state and IAsyncResult values pass through unchanged.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.ProxyAdapters.EntryDeviceProxyAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CommunicationInt.NetworkStructure;
using Fdt.Datatypes.CommunicationTypes;
using Fdt.Communication;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3SubTopologyAdapter : ISubTopology
	{
		public bool EndValidateAddChild(IAsyncResult ar)
		{
			return m_fdt3SubTopology.EndValidateAddChild(ar);
		}

		/// <summary>
		/// Takes the new parent id, whereas BeginChildRepositioned takes the old parent id.
		/// </summary>
		public IAsyncResult BeginValidateRepositionChild(Guid childId, Guid newParentId, AsyncCallback callback, object state)
		{
			return m_fdt3SubTopology.BeginValidateRepositionChild(childId, newParentId, callback, state);
		}

		public bool EndValidateRepositionChild(IAsyncResult ar)
		{
			return m_fdt3SubTopology.EndValidateRepositionChild(ar);
		}

		public void EndChildAdded(IAsyncResult ar)
		{
			m_fdt3SubTopology.EndChildAdded(ar);
		}

		/// <summary>
		/// Takes the child's previous parent, in contrast to BeginValidateRepositionChild, which
		/// takes the new one.
		/// </summary>
		public IAsyncResult BeginChildRepositioned(Guid childId, Guid oldParentId, AsyncCallback callback, object state)
		{
			return m_fdt3SubTopology.BeginChildRepositioned(childId, oldParentId, callback, state);
		}

		public void EndChildRepositioned(IAsyncResult ar)
		{
			m_fdt3SubTopology.EndChildRepositioned(ar);
		}

		public IAsyncResult BeginValidateRemoveChild(Guid childId, AsyncCallback callback, object state)
		{
			return m_fdt3SubTopology.BeginValidateRemoveChild(childId, callback, state);
		}

		public bool EndValidateRemoveChild(IAsyncResult ar)
		{
			return m_fdt3SubTopology.EndValidateRemoveChild(ar);
		}

		public IAsyncResult BeginChildRemoved(Guid childId, AsyncCallback callback, object state)
		{
			return m_fdt3SubTopology.BeginChildRemoved(childId, callback, state);
		}

		public void EndChildRemoved(IAsyncResult ar)
		{
			m_fdt3SubTopology.EndChildRemoved(ar);
		}
	}
}
