/*
 * Adapts ITopology onto pd for completing child add, reposition, remove and move operations and
 * for DTM lookup. Calls pass through unchanged, except EndGetDtm, which wraps the proxy from pd in
 * a DtmProxyAdapter.
 */
using System;
using Fdt.Frame;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class TopologyAdapter : ITopology
    {
        /// <summary>
        /// Returns the Guid pd reports for the added child, unchanged.
        /// </summary>
        public Guid EndAddChild(IAsyncResult asyncResult)
        {
            return (pd.EndAddChild(asyncResult));
        }

        public IAsyncResult BeginRepositionChild(Guid childDtmId, Guid successorDtmId, AsyncCallback callback, object asyncState)
        {
            return pd.BeginRepositionChild(childDtmId, successorDtmId, callback, asyncState);
        }

        public void EndRepositionChild(IAsyncResult asyncResult)
        {
            pd.EndRepositionChild(asyncResult);
        }

        public void EndRemoveChild(IAsyncResult asyncResult)
        {
            pd.EndRemoveChild(asyncResult);
        }

        public void EndMoveChild(IAsyncResult asyncResult)
        {
            pd.EndMoveChild(asyncResult);
        }

        public IAsyncResult BeginGetDtm(Guid dtmId, AsyncCallback callback, object asyncState)
        {
            return pd.BeginGetDtm(dtmId, callback, asyncState);
        }

        /// <summary>
        /// A new DtmProxyAdapter is made on each call, so two lookups of the same dtmId return
        /// distinct wrapper objects.
        /// </summary>
        public IDtmProxy EndGetDtm(IAsyncResult asyncResult)
        {
            return new DtmProxyAdapter(pd.EndGetDtm(asyncResult));
        }
    }
}
