/*
 * Exposes an instance-data object in another domain as a local IInstanceData: it reads data info,
 * reads and writes values, and relays three change events. Requests follow the Begin/Cancel/End
 * carrier scheme. Request lists and results are wrapped in parameter carriers, and progress
 * callbacks in holders that also keep the caller's state. All three events share one EventSink and
 * one lock. The first handler added to any of them registers the sink with the marshaller, and the
 * sink then raises whichever event is reported to it. Disconnect unregisters the sink before
 * releasing the marshaller.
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
    /// Stands for an object's IInstanceData in another application domain and calls it through its marshaller.
    /// </summary>
    internal class InstanceDataProxy : ProxyBase, IInstanceData
    {
        internal InstanceDataProxy(IInstanceDataRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IInstanceDataRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // Removing the sink comes before releasing the marshaller; if removal throws one
                // of the caught exceptions, the marshaller's Disconnect is not reached.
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

        public ModificationInDtm ModifiedInDtm
        {
            get
            {
                // Returned as the marshaller gives it, with no carrier around it.
                return WrappedMarshaller.ModifiedInDtm;
            }
        }

        public IAsyncResult BeginGetDataInfo(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // The progress holder here is the non-generic one, while BeginRead and BeginWrite use
            // the generic holder typed on FdtList<ResponseInfo>.
            var calleeAsyncResult = WrappedMarshaller.BeginGetDataInfo(progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelGetDataInfo(IAsyncResult asyncResult)
        {
            // Passes the marshaller its own async result, taken from a carrier such as the one
            // BeginGetDataInfo returned; any other IAsyncResult type fails the cast.
            WrappedMarshaller.CancelGetDataInfo(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public DataInfo EndGetDataInfo(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndGetDataInfo(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            return result == null ? null : result.Get();
        }

        public IAsyncResult BeginRead(FdtList<ReadRequest> readRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // The read requests travel in a parameter carrier. A null progress callback stays
            // null; otherwise its holder is typed on FdtList<ResponseInfo> and keeps asyncState.
            var calleeAsyncResult = WrappedMarshaller.BeginRead(ParameterCarrierFactory.Create(readRequests), progress == null ? null : new CallerFdtProgressCallbackHolder<FdtList<ResponseInfo>>(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelRead(IAsyncResult asyncResult)
        {
            WrappedMarshaller.CancelRead(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public FdtList<ResponseInfo> EndRead(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndRead(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            // A null carrier gives a null list; otherwise Get unwraps the responses.
            return result == null ? null : result.Get();
        }

        public IAsyncResult BeginWrite(FdtList<WriteRequest> writeRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Mirrors BeginRead, with write requests in place of read requests.
            var calleeAsyncResult = WrappedMarshaller.BeginWrite(ParameterCarrierFactory.Create(writeRequests), progress == null ? null : new CallerFdtProgressCallbackHolder<FdtList<ResponseInfo>>(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelWrite(IAsyncResult asyncResult)
        {
            WrappedMarshaller.CancelWrite(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public FdtList<ResponseInfo> EndWrite(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndWrite(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            // Same unwrapping as EndRead: a null carrier gives a null list.
            return result == null ? null : result.Get();
        }

        /// <summary>
        /// One lock and one sink serve all three events, so handlers on any of them share the same
        /// registration with the marshaller.
        /// </summary>
        private readonly object _eventLock = new object();
        private EventSink _eventSink;

        private ModifiedInDtmChangedEventHandler _modifiedInDtmChanged;

        public event ModifiedInDtmChangedEventHandler ModifiedInDtmChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _modifiedInDtmChanged += value;
                    // Every add calls ConnectEventSink, but only the first add on any of the three
                    // events creates and registers the sink.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing a handler leaves the sink registered, even when no handler of any
                    // event remains; only Disconnect unregisters it.
                    _modifiedInDtmChanged -= value;
                }
            }
        }

        /// <summary>
        /// DataValueChanged and DataInfoChanged share the DataInfoChangedEventHandler type but keep
        /// separate fields, so the sink raises only the event that was reported.
        /// </summary>
        private DataInfoChangedEventHandler _dataValueChanged;

        public event DataInfoChangedEventHandler DataValueChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _dataValueChanged += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _dataValueChanged -= value;
                }
            }
        }

        private DataInfoChangedEventHandler _dataInfoChanged;

        public event DataInfoChangedEventHandler DataInfoChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _dataInfoChanged += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _dataInfoChanged -= value;
                }
            }
        }

        private void ConnectEventSink()
        {
            // Takes no lock itself; it runs only inside the add accessors, which hold _eventLock,
            // so two concurrent adds cannot create two sinks.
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
                    // Clearing the field after unregistering lets a later add create and register
                    // a new sink.
                    WrappedMarshaller.RemoveEventSink(_eventSink);
                    _eventSink.Disconnect();
                    _eventSink = null;
                }
            }
        }

        /// <summary>
        /// Receives the events of the object in the other domain and raises them to this proxy's handlers.
        /// </summary>
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, IInstanceDataEventSink
        {
            /// <summary>
            /// Used only to read the proxy's handler fields, which the sink reads without taking
            /// _eventLock.
            /// </summary>
            private readonly InstanceDataProxy _proxy;

            public EventSink(InstanceDataProxy proxy)
            {
                _proxy = proxy;
            }

            public void ModifiedInDtmChanged(Guid dtmSystemTag, bool modifiedInDtm)
            {
                // Copying the field to a local before the null check keeps a handler removed
                // between the check and the call from causing a null invocation.
                var handler = _proxy._modifiedInDtmChanged;
                if (handler != null)
                {
                    handler(dtmSystemTag, modifiedInDtm);
                }
            }

            public void DataValueChanged(Guid dtmSystemTag, ParameterCarrier<FdtList<IdReference>> changedAccessibleData)
            {
                var handler = _proxy._dataValueChanged;
                if (handler != null)
                {
                    // The changed ids arrive in a parameter carrier; a null carrier reaches the
                    // handlers as a null list.
                    handler(dtmSystemTag, changedAccessibleData == null ? null : changedAccessibleData.Get());
                }
            }

            public void DataInfoChanged(Guid dtmSystemTag, ParameterCarrier<FdtList<IdReference>> changedAccessibleData)
            {
                var handler = _proxy._dataInfoChanged;
                if (handler != null)
                {
                    // Same as DataValueChanged, but raises DataInfoChanged.
                    handler(dtmSystemTag, changedAccessibleData == null ? null : changedAccessibleData.Get());
                }
            }
        }
    }
}
