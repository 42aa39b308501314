/*
 * Maps the asynchronous connect, transaction and disconnect operations of ICommunication onto
 * remote calls. Each Begin method hands its request, delegates and state to
 * InvokeBeginAsyncMethod. Cancel methods pass the IAsyncResult to InvokeCancelAsyncMethod, and End
 * methods pass it to InvokeEndAsyncMethod with the expected result type. The IAsyncResult an
 * operation's Begin returns is what its Cancel and End calls receive.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CommunicationRemoteProxy : RemoteProxyBase, ICommunication
    {
        public CommunicationRemoteProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        IAsyncResult ICommunication.BeginConnect(ConnectRequest request, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // Besides the progress and completion delegates, connect also sends an AbortCallback
            // delegate among its arguments.
            return this.InvokeBeginAsyncMethod("BeginConnect", request, abortCallback, progress, callback, asyncState);
        }

        void ICommunication.CancelConnect(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelConnect", asyncResult);
        }

        ConnectResponse ICommunication.EndConnect(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<ConnectResponse>("EndConnect", asyncResult);
        }

        IAsyncResult ICommunication.BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            // Explicit type arguments are given because the progress delegate here is generic over
            // the response list. The first names that progress type, and the other two name the
            // request list and the communication reference Guid.
            return this.InvokeBeginAsyncMethod<FdtList<TransactionResponse>, FdtList<TransactionRequest>, Guid>("BeginCommunicationRequest", request, communicationReference, progress, callback, asyncState);
        }

        void ICommunication.CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelCommunicationRequest", asyncResult);
        }

        FdtList<TransactionResponse> ICommunication.EndCommunicationRequest(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FdtList<TransactionResponse>>("EndCommunicationRequest", asyncResult);
        }

        IAsyncResult ICommunication.BeginDisconnect(DisconnectRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return this.InvokeBeginAsyncMethod("BeginDisconnect", request, progress, callback, asyncState);
        }

        DisconnectResponse ICommunication.EndDisconnect(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<DisconnectResponse>("EndDisconnect", asyncResult);
        }
    }
}
