/*
 * Maps the ICommunication asynchronous pattern onto remote calls: each Begin method hands its
 * request, callbacks and state to a base helper that returns an IAsyncResult, and the matching
 * Cancel and End methods pass that result back under their own names. Connect, communication
 * request and disconnect all follow this shape, with disconnect offering no cancel. Each End
 * method returns the typed response from the remote result.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CommunicationRemoteProxy : RemoteProxyBase, ICommunication
    {
        public CommunicationRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        IAsyncResult ICommunication.BeginConnect(ConnectRequest request, AbortCallback abortCallback, Fdt.ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The abort callback travels as an ordinary argument next to the request, while
            // progress, completion callback and state fill the helper's trailing positions.
            return InvokeBeginAsyncMethod("BeginConnect", request, abortCallback, progress, callback, asyncState);
        }

        void ICommunication.CancelConnect(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelConnect", asyncResult);
        }

        ConnectResponse ICommunication.EndConnect(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<ConnectResponse>("EndConnect", asyncResult);
        }

        IAsyncResult ICommunication.BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, Fdt.ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            // The typed progress callback needs explicit type arguments: the progress payload type
            // first, then the request list and communication reference types in argument order.
            return InvokeBeginAsyncMethod<FdtList<TransactionResponse>, FdtList<TransactionRequest>, Guid>("BeginCommunicationRequest", request, communicationReference, progress, callback, asyncState);
        }

        void ICommunication.CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelCommunicationRequest", asyncResult);
        }

        FdtList<TransactionResponse> ICommunication.EndCommunicationRequest(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FdtList<TransactionResponse>>("EndCommunicationRequest", asyncResult);
        }

        IAsyncResult ICommunication.BeginDisconnect(DisconnectRequest request, Fdt.ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginDisconnect", request, progress, callback, asyncState);
        }

        DisconnectResponse ICommunication.EndDisconnect(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<DisconnectResponse>("EndDisconnect", asyncResult);
        }
    }
}
