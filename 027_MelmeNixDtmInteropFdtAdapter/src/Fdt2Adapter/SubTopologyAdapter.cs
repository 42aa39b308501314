/*
 * Adapts ISubTopology onto pb for checking and applying changes to child DTMs. Each child
 * operation comes as a validate pair that returns a bool verdict and a notification pair with no
 * result. Begin calls pass ids, callback and state to pb unchanged. End calls return pb's result
 * for the same IAsyncResult.
 */
using System;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class SubTopologyAdapter : Fdt.Communication.ISubTopology
    {
        public bool EndValidateAddChild(IAsyncResult asyncResult)
        {
            return pb.EndValidateAddChild(asyncResult);
        }

        /// <summary>
        /// childDtmId and successorDtmId have the same type. Swapping them here would compile but
        /// change what pb is asked about, so keep their order.
        /// </summary>
        public IAsyncResult BeginValidateRepositionChild(Guid childDtmId, Guid successorDtmId, AsyncCallback callback, object asyncState)
        {
            return pb.BeginValidateRepositionChild(childDtmId, successorDtmId, callback, asyncState);
        }

        /// <summary>
        /// pb's bool is returned as is, with no mapping or default on failure.
        /// </summary>
        public bool EndValidateRepositionChild(IAsyncResult asyncResult)
        {
            return (pb.EndValidateRepositionChild(asyncResult));
        }

        public void EndChildAdded(IAsyncResult asyncResult)
        {
            pb.EndChildAdded(asyncResult);
        }

        /// <summary>
        /// Takes the same two ids as the reposition validation, in the same order.
        /// </summary>
        public IAsyncResult BeginChildRepositioned(Guid childDtmId, Guid successorDtmId, AsyncCallback callback, object asyncState)
        {
            return pb.BeginChildRepositioned(childDtmId, successorDtmId, callback, asyncState);
        }

        public void EndChildRepositioned(IAsyncResult asyncResult)
        {
            pb.EndChildRepositioned(asyncResult);
        }

        /// <summary>
        /// Removal needs only the child id. Its validate and notification pairs match the add and
        /// reposition ones.
        /// </summary>
        public IAsyncResult BeginValidateRemoveChild(Guid childDtmId, AsyncCallback callback, object asyncState)
        {
            return pb.BeginValidateRemoveChild(childDtmId, callback, asyncState);
        }

        public bool EndValidateRemoveChild(IAsyncResult asyncResult)
        {
            return (pb.EndValidateRemoveChild(asyncResult));
        }

        public IAsyncResult BeginChildRemoved(Guid childDtmId, AsyncCallback callback, object asyncState)
        {
            return pb.BeginChildRemoved(childDtmId, callback, asyncState);
        }

        public void EndChildRemoved(IAsyncResult asyncResult)
        {
            pb.EndChildRemoved(asyncResult);
        }
    }
}
