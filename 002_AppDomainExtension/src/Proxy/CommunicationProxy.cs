/*
 * Forwards the ICommunication calls made in this domain to a marshaller in another application
 * domain. Arguments are turned into carriers on the way out, and carrier results are turned back
 * into plain values on the way in. Every Begin method wraps the caller's callback, progress
 * callback and request, starts the remote call, and returns a CallerAsyncResultCarrier that holds
 * the callee's result and asyncState. The Cancel and End methods take that carrier back, pull the
 * callee result out of it and pass it on. They therefore accept only results produced by this
 * proxy's own Begin methods.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using AppDomainExtension.Carriers.AbortCallback;
using AppDomainExtension.Carriers.AsyncCallback;
using AppDomainExtension.Carriers.AsyncResult;
using AppDomainExtension.Carriers.CancelEvent;
using AppDomainExtension.Carriers.CloseMeRequest;
using AppDomainExtension.Carriers.FdtProgress;
using AppDomainExtension.Carriers.Parameter;
using AppDomainExtension.Carriers.SubscriptionCallback;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.Comparison;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.Frame.AuditTrail;
using Fdt.Frame.Storage;
using Fdt.Frame.Ui;
using AppDomainExtension.Proxy;

namespace AppDomainExtension
{
    /// <summary>
    /// Stands for an object's ICommunication in another application domain and calls it through its marshaller.
    /// </summary>
    internal class CommunicationProxy : ProxyBase, ICommunication
    {
        internal CommunicationProxy(ICommunicationRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        /// <summary>
        /// Every member of this proxy goes through this marshaller. It is set once in the
        /// constructor and has no public setter.
        /// </summary>
        internal ICommunicationRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            // Only RemotingException and AppDomainUnloadedException are swallowed, so calling
            // Disconnect after the other domain is gone does nothing. Any other exception from the
            // marshaller still reaches the caller.
            try
            {
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        public IAsyncResult BeginConnect(ConnectRequest request, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // A null callback is replaced by an empty delegate, so the holder always has something
            // to invoke when the remote call completes.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // The request crosses as a parameter carrier. Abort and progress callbacks are wrapped
            // in holders only when they are given, so a null one stays null on the other side. The
            // progress holder also receives asyncState.
            var calleeAsyncResult = WrappedMarshaller.BeginConnect(ParameterCarrierFactory.Create(request), abortCallback == null ? null : new CallerAbortCallbackHolder(abortCallback), progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // The holder has to exist before the remote call, but the carrier it reports is only
            // created after that call returns, so it is attached here. The caller's callback then
            // receives this same carrier instead of the callee's result.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            // The cast requires the IAsyncResult returned by this proxy's BeginConnect. Any other
            // implementation throws InvalidCastException, and null throws NullReferenceException
            // when the callee result is fetched.
            WrappedMarshaller.CancelConnect(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndConnect(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            // A null carrier from the other domain gives null; otherwise Get unwraps the
            // ConnectResponse.
            return result == null ? null : result.Get();
        }

        public IAsyncResult BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // This follows the same steps as BeginConnect, with two differences.
            // communicationReference is a Guid and is passed directly, and the progress holder is
            // typed for the list of transaction responses.
            var calleeAsyncResult = WrappedMarshaller.BeginCommunicationRequest(ParameterCarrierFactory.Create(request), communicationReference, progress == null ? null : new CallerFdtProgressCallbackHolder<FdtList<TransactionResponse>>(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            WrappedMarshaller.CancelCommunicationRequest(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndCommunicationRequest(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            return result == null ? null : result.Get();
        }

        public IAsyncResult BeginDisconnect(DisconnectRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Unlike BeginConnect, there is no abort callback to wrap here.
            var calleeAsyncResult = WrappedMarshaller.BeginDisconnect(ParameterCarrierFactory.Create(request), progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndDisconnect(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            return result == null ? null : result.Get();
        }
    }
}
