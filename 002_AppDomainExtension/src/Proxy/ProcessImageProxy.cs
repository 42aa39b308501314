/*
 * Forwards IProcessImage calls to a marshaller in another application domain. BusMasterInfo
 * crosses as a parameter carrier in both directions. Getting and setting process image info each
 * run as a Begin and End pair, and only getting has Cancel: Begin wraps the callback and progress
 * in holders the other domain calls back and returns a CallerAsyncResultCarrier pairing the
 * callee's result with the caller's state, which Cancel and End unwrap. ProcessImageChanged comes
 * through one EventSink registered with the marshaller on the first subscription and unregistered
 * by Disconnect before the marshaller is released.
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
    /// Stands for an object's IProcessImage in another application domain and calls it through its marshaller.
    /// </summary>
    internal class ProcessImageProxy : ProxyBase, IProcessImage
    {
        internal ProcessImageProxy(IProcessImageRemoteable marshaller)
        {
            // Stored without a null check; every member calls through it.
            WrappedMarshaller = marshaller;
        }

        internal IProcessImageRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // Removing the sink is itself a marshaller call, so it comes before the
                // marshaller's Disconnect; a remoting exception there skips that Disconnect.
                DisconnectEventSink();
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        public FdtList<BusMasterInfo> BusMasterInfo
        {
            get
            {
                var value = WrappedMarshaller.BusMasterInfo;
                // A null carrier from the marshaller maps to a null list.
                return value == null ? null : value.Get();
            }
            set
            {
                // Even a null list is handed to the factory; what the carrier holds then depends
                // on ParameterCarrierFactory.
                WrappedMarshaller.BusMasterInfo = ParameterCarrierFactory.Create(value);
            }
        }

        public IAsyncResult BeginGetProcessImageInfo(string masterId, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // A null callback becomes an empty delegate so the holder always has a target on
            // completion.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // The master id goes across as a plain string, while progress is wrapped with
            // asyncState, or sent as null when absent.
            var calleeAsyncResult = WrappedMarshaller.BeginGetProcessImageInfo(masterId, progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // Set after the remote Begin returns, because the caller-side carrier wraps the
            // callee's result.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelGetProcessImageInfo(IAsyncResult asyncResult)
        {
            // Only carriers from this proxy's Begin methods pass the cast; any other IAsyncResult
            // throws InvalidCastException, and null throws NullReferenceException.
            WrappedMarshaller.CancelGetProcessImageInfo(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public ProcessImageInfo EndGetProcessImageInfo(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndGetProcessImageInfo(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            // A null carrier from the marshaller yields a null ProcessImageInfo.
            return result == null ? null : result.Get();
        }

        public IAsyncResult BeginSetProcessImageInfo(string masterId, ProcessImageInfo processImageDescription, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Only the description is wrapped in a carrier; the master id and progress holder go
            // across as for the get operation.
            var calleeAsyncResult = WrappedMarshaller.BeginSetProcessImageInfo(masterId, ParameterCarrierFactory.Create(processImageDescription), progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndSetProcessImageInfo(IAsyncResult asyncResult)
        {
            WrappedMarshaller.EndSetProcessImageInfo(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public void SetIOSignalInfo(string id, string frameApplicationTag, bool isLocked)
        {
            // All three values go across as they are, with no carrier.
            WrappedMarshaller.SetIOSignalInfo(id, frameApplicationTag, isLocked);
        }

        /// <summary>
        /// Guards _processImageChanged and _eventSink, so subscribing and disconnecting do not
        /// interleave.
        /// </summary>
        private readonly object _eventLock = new object();
        private EventSink _eventSink;

        private ProcessImageChangedEventHandler _processImageChanged;

        public event ProcessImageChangedEventHandler ProcessImageChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _processImageChanged += value;
                    // Only the first add since the last disconnect creates and registers a sink;
                    // later adds reuse it.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing the last handler leaves the sink registered; its callbacks then see
                    // a null field and raise nothing.
                    _processImageChanged -= value;
                }
            }
        }

        /// <summary>
        /// Has no lock of its own and relies on the add accessor holding _eventLock, so two threads
        /// cannot register two sinks.
        /// </summary>
        private void ConnectEventSink()
        {
            if (_eventSink == null)
            {
                _eventSink = new EventSink(this);
                WrappedMarshaller.AddEventSink(_eventSink);
            }
        }

        private void DisconnectEventSink()
        {
            lock (_eventLock)
            {
                if (_eventSink != null)
                {
                    WrappedMarshaller.RemoveEventSink(_eventSink);
                    _eventSink.Disconnect();
                    // Clearing the field lets a later subscription register a fresh sink.
                    _eventSink = null;
                }
            }
        }

        /// <summary>
        /// Receives the events of the object in the other domain and raises them to this proxy's handlers.
        /// </summary>
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, IProcessImageEventSink
        {
            private readonly ProcessImageProxy _proxy;

            public EventSink(ProcessImageProxy proxy)
            {
                _proxy = proxy;
            }

            public void ProcessImageChanged(Guid dtmSystemTag, string masterId, ParameterCarrier<FdtList<IdReference>> changedProcessImageItems)
            {
                // The delegate is copied to a local, read without the lock, so a concurrent remove
                // cannot leave a null to invoke between the check and the call.
                var handler = _proxy._processImageChanged;
                if (handler != null)
                {
                    // The master id is passed through unchanged; a null carrier of changed items
                    // reaches handlers as a null list.
                    handler(dtmSystemTag, masterId, changedProcessImageItems == null ? null : changedProcessImageItems.Get());
                }
            }
        }
    }
}
