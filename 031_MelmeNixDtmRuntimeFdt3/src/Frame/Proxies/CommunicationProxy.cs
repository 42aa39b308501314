/*
 * Forwards every communication call of an FDT 3 DTM to the channel it was built from. The
 * channel's Communication is read once in the constructor and kept, so all later calls reach that
 * same object. Each Begin call returns the channel's own IAsyncResult unchanged, and the matching
 * Cancel and End calls hand it straight back, so the caller must pair them on this proxy or on the
 * channel's communication alike.
 */
using System;
using Fdt;
using Fdt.Communication;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Proxies
{
    /// <summary>
    /// The ICommunication an FDT 3 DTM gets from a channel: every call goes to the channel's own communication.
    /// (Written like the FDT 2 runtime's CommunicationProxy. The FDT 2 runtime's HART basic
    /// to HART FSK remapping of connect requests is left out: the stand-in ConnectRequest carries no protocol id.)
    /// </summary>
    internal class CommunicationProxy : ICommunication
    {
        private readonly ICommunication mNativeCommunication;
        private readonly bool mRemappingNeeded;

        public CommunicationProxy(ICommunicationChannel communicationChannel, bool remappingNeeded)
        {
            // A missing channel fails here, at construction, instead of at the first call.
            if (communicationChannel == null)
            {
                throw new ArgumentNullException("communicationChannel");
            }

            mNativeCommunication = communicationChannel.Communication;
            mRemappingNeeded = remappingNeeded;
        }

        /// <summary>
        /// The callback and async state pass through untouched, so the callback receives the
        /// channel's own result object, which EndConnect then expects.
        /// </summary>
        public IAsyncResult BeginConnect(ConnectRequest request, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return mNativeCommunication.BeginConnect(request, abortCallback, progress, callback, asyncState);
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            mNativeCommunication.CancelConnect(asyncResult);
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            return mNativeCommunication.EndConnect(asyncResult);
        }

        /// <summary>
        /// The communication reference and request list pass unchanged; partial responses reach the
        /// progress callback directly from the channel.
        /// </summary>
        public IAsyncResult BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            return mNativeCommunication.BeginCommunicationRequest(request, communicationReference, progress, callback, asyncState);
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            mNativeCommunication.CancelCommunicationRequest(asyncResult);
        }

        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            return mNativeCommunication.EndCommunicationRequest(asyncResult);
        }

        /// <summary>
        /// Disconnect has no cancel counterpart here; once begun it runs until EndDisconnect
        /// returns the channel's response.
        /// </summary>
        public IAsyncResult BeginDisconnect(DisconnectRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return mNativeCommunication.BeginDisconnect(request, progress, callback, asyncState);
        }

        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            return mNativeCommunication.EndDisconnect(asyncResult);
        }
    }
}
