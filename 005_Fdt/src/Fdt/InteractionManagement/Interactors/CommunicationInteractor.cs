/*
 * Wraps ICommunication so that connect, communication request and disconnect each run as Begin/End
 * pairs through an async call interactor. Connect and communication request also have a Cancel.
 * Each Begin creates a new interactor and returns it as the IAsyncResult. The matching End
 * recovers it with CheckAsyncResult, calls the wrapped End through EndXyz and disposes it. The
 * Cancel methods only forward the cancel, and nothing else is shared between calls.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Communication;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts ICommunication.
    /// </summary>
    internal class CommunicationInteractor : Interactor<ICommunication>, ICommunication
    {
        public IAsyncResult BeginConnect(ConnectRequest request, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            // BeginXyzAbPa is used because the wrapped BeginConnect takes an abort callback in
            // front of the progress callback. The abort callback goes only to the wrapped call,
            // not to the interactor factory.
            asyncCallInteractor.BeginXyzAbPa(WrappedObject.BeginConnect, request, abortCallback, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.CancelXyz(WrappedObject.CancelConnect);
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            ConnectResponse result = asyncCallInteractor.EndXyz(WrappedObject.EndConnect);
            asyncCallInteractor.Dispose();
            return result;
        }

        public IAsyncResult BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            // The progress argument is a ProgressCallback<FdtList<TransactionResponse>>, so the
            // generic CreateAsyncCallInteractor overload is chosen, with T =
            // FdtList<TransactionResponse>.
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            // BeginXyzPga matches the generic progress callback and forwards the communication
            // reference Guid unchanged.
            asyncCallInteractor.BeginXyzPga(WrappedObject.BeginCommunicationRequest, request, communicationReference, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.CancelXyz(WrappedObject.CancelCommunicationRequest);
        }

        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            // The list produced by the wrapped EndCommunicationRequest is returned as is, after
            // the interactor is disposed.
            FdtList<TransactionResponse> result = asyncCallInteractor.EndXyz(WrappedObject.EndCommunicationRequest);
            asyncCallInteractor.Dispose();
            return result;
        }

        public IAsyncResult BeginDisconnect(DisconnectRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            // Disconnect is forwarded with the plain progress variant, like connect but without an
            // abort callback.
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginDisconnect, request, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            DisconnectResponse result = asyncCallInteractor.EndXyz(WrappedObject.EndDisconnect);
            // Disposing here ends the interactor's life. Passing the same IAsyncResult to a second
            // End therefore works on an interactor that is already disposed.
            asyncCallInteractor.Dispose();
            return result;
        }

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
