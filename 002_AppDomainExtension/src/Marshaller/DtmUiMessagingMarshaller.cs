/*
 * Exposes an IDtmUiMessaging object to another application domain. Sending messages follows a
 * begin/cancel/end pattern: Begin starts the real call, registers its async result and returns a
 * carrier, and Cancel and End turn that carrier back into the result through GetAsyncResult.
 * Values cross the boundary in ParameterCarrier wrappers. Four transaction and DTM events are
 * hooked when the first event sink registers, unhooked when the last one leaves, and relayed to a
 * snapshot of the sinks in between.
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
    /// Offers an object's IDtmUiMessaging across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DtmUiMessagingMarshaller : MarshallerBase<IDtmUiMessaging>, IDtmUiMessagingRemoteable
    {
        internal DtmUiMessagingMarshaller(IDtmUiMessaging realObject)
            : base(realObject)
        {
        }

        public ParameterCarrier<DtmMessageTypes> UiMessageTypes
        {
            get
            {
                var value = RealObject.UiMessageTypes;
                // The message types value goes out in a ParameterCarrier rather than as a bare
                // value.
                return ParameterCarrierFactory.Create(value);
            }
        }

        public CalleAsyncResultCarrier BeginSendMessages(ParameterCarrier<FdtList<DtmRequestMessage>> requests, CallerFdtProgressCallbackHolder<FdtList<DtmResponseMessage>> progress, CallerAsyncCallbackHolder callback)
        {
            // The caller's callback is wrapped before the real Begin call, so that the wrapped
            // delegate can be passed in as the completion callback.
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // Null request or progress carriers become null arguments. Otherwise the request list
            // is unwrapped and the progress holder is turned into a callee-side callback. The
            // state argument is always null.
            var asyncResult = RealObject.BeginSendMessages(requests == null ? null : requests.Get(), progress == null ? null : new CalleFdtProgressCallbackHolder<FdtList<DtmResponseMessage>>(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // SetReady is called only after AddAsyncResult has returned the carrier, and every
            // Begin method in these marshallers keeps this order.
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelSendMessages(CalleAsyncResultCarrier asyncResult)
        {
            // Takes the carrier returned by BeginSendMessages; unlike EndSendMessages, it passes
            // false to GetAsyncResult.
            RealObject.CancelSendMessages(GetAsyncResult(asyncResult, false));
        }

        public ParameterCarrier<FdtList<DtmResponseMessage>> EndSendMessages(CalleAsyncResultCarrier asyncResult)
        {
            var result = RealObject.EndSendMessages(GetAsyncResult(asyncResult, true));
            // The response list is wrapped in a carrier for the return trip.
            return ParameterCarrierFactory.Create(result);
        }

        /// <summary>
        /// Registered sinks, and also the lock object for the list and for hooking the four events.
        /// Duplicate registrations are kept, so such a sink is called once per entry.
        /// </summary>
        private readonly List<IDtmUiMessagingEventSink> _eventSinks = new List<IDtmUiMessagingEventSink>();

        public void AddEventSink(IDtmUiMessagingEventSink sink)
        {
            lock (_eventSinks)
            {
                // Hooking only on the empty-to-one transition attaches each handler once, however
                // many sinks register.
                if (_eventSinks.Count == 0)
                {
                    RealObject.TransactionStarted += HandleTransactionStarted;
                    RealObject.TransactionCommitted += HandleTransactionCommitted;
                    RealObject.TransactionClosed += HandleTransactionClosed;
                    RealObject.DtmSpecificEventOccured += HandleDtmSpecificEventOccured;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IDtmUiMessagingEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // The handlers are detached only when no sinks remain. Removing a sink that was
                // never added leaves the list unchanged.
                if (_eventSinks.Count == 0)
                {
                    RealObject.TransactionStarted -= HandleTransactionStarted;
                    RealObject.TransactionCommitted -= HandleTransactionCommitted;
                    RealObject.TransactionClosed -= HandleTransactionClosed;
                    RealObject.DtmSpecificEventOccured -= HandleDtmSpecificEventOccured;
                }
            }
        }

        private void HandleTransactionStarted()
        {
            IDtmUiMessagingEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // A snapshot taken under the lock; the sinks are called after the lock is
                // released, so they may register or unregister during the call.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                eventSink.TransactionStarted();
            }
        }

        private void HandleTransactionCommitted(FdtList<DataSubsetInfo> subsetsChanged)
        {
            IDtmUiMessagingEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // A new carrier is created for each sink, so each sink receives its own wrapper
                // around the same changed-subset list.
                eventSink.TransactionCommitted(ParameterCarrierFactory.Create(subsetsChanged));
            }
        }

        private void HandleTransactionClosed()
        {
            IDtmUiMessagingEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                eventSink.TransactionClosed();
            }
        }

        private void HandleDtmSpecificEventOccured(FdtList<DtmEventMessage> eventMessages)
        {
            IDtmUiMessagingEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // As in HandleTransactionCommitted, each sink gets its own carrier around the
                // event message list.
                eventSink.DtmSpecificEventOccured(ParameterCarrierFactory.Create(eventMessages));
            }
        }
    }
}
