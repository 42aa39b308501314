/*
 * Exposes an ICommunication object to another application domain for connecting, exchanging
 * transactions and disconnecting. Each Begin method wraps the caller's callback holders, starts
 * the real operation with a null state, registers the IAsyncResult with the base class and returns
 * its carrier. It marks the async callback holder ready only after that registration. The Cancel
 * and End methods map the carrier back through GetAsyncResult. Connect and the communication
 * request can be cancelled, but disconnect has no cancel method here.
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
using AppDomainExtension.LifetimeWrapper;
using AppDomainExtension.Marshaller;

namespace AppDomainExtension
{
    /// <summary>
    /// Offers an object's ICommunication across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class CommunicationMarshaller : MarshallerBase<ICommunication>, ICommunicationRemoteable
    {
        internal CommunicationMarshaller(ICommunication realObject)
            : base(realObject)
        {
        }

        public CalleAsyncResultCarrier BeginConnect(ParameterCarrier<ConnectRequest> request, CallerAbortCallbackHolder abortCallback, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            // The callback holder exists before the call, because its delegate is one of the
            // arguments.
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // Connect also takes an abort callback. When the caller supplied a holder, it is
            // wrapped in a CalleAbortCallbackHolder and its delegate passed on; otherwise null is
            // passed. A null request carrier becomes a null request.
            var asyncResult = RealObject.BeginConnect(request == null ? null : request.Get(), abortCallback == null ? null : new CalleAbortCallbackHolder(abortCallback).GetAbortCallback(), progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // SetReady comes only after AddAsyncResult has produced the carrier, in the same order
            // as in the other Begin methods.
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelConnect(CalleAsyncResultCarrier asyncResult)
        {
            // The lookup passes false, whereas EndConnect passes true. The base class decides what
            // that flag does.
            RealObject.CancelConnect(GetAsyncResult(asyncResult, false));
        }

        public ParameterCarrier<ConnectResponse> EndConnect(CalleAsyncResultCarrier asyncResult)
        {
            // The connect response is packed into a carrier, including when it is null.
            var result = RealObject.EndConnect(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }

        public CalleAsyncResultCarrier BeginCommunicationRequest(ParameterCarrier<FdtList<TransactionRequest>> request, Guid communicationReference, CallerFdtProgressCallbackHolder<FdtList<TransactionResponse>> progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // The communication reference Guid goes to the real object unchanged, next to the
            // unpacked transaction list.
            var asyncResult = RealObject.BeginCommunicationRequest(request == null ? null : request.Get(), communicationReference, progress == null ? null : new CalleFdtProgressCallbackHolder<FdtList<TransactionResponse>>(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelCommunicationRequest(CalleAsyncResultCarrier asyncResult)
        {
            // Cancelling a request uses the false lookup, like CancelConnect.
            RealObject.CancelCommunicationRequest(GetAsyncResult(asyncResult, false));
        }

        public ParameterCarrier<FdtList<TransactionResponse>> EndCommunicationRequest(CalleAsyncResultCarrier asyncResult)
        {
            // The transaction responses are returned in a carrier.
            var result = RealObject.EndCommunicationRequest(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }

        public CalleAsyncResultCarrier BeginDisconnect(ParameterCarrier<DisconnectRequest> request, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // Disconnect takes no abort callback. Its request carrier and progress holder are
            // unpacked by the same null rules as connect.
            var asyncResult = RealObject.BeginDisconnect(request == null ? null : request.Get(), progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public ParameterCarrier<DisconnectResponse> EndDisconnect(CalleAsyncResultCarrier asyncResult)
        {
            // The lookup passes true, as in the other End methods, and the disconnect response
            // goes back in a carrier.
            var result = RealObject.EndDisconnect(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }
    }
}
