/*
 * Forwards IOnlineOperation calls to a marshaller in another application domain. Reading data,
 * writing data and reading device status each run as a Begin and End pair; reading and writing
 * data also have Cancel. Begin wraps the callback and progress in holders the other domain calls
 * back and returns a CallerAsyncResultCarrier holding the callee's result and the caller's state,
 * which Cancel and End unwrap again. DeviceStatusChanged is delivered through one EventSink
 * registered with the marshaller on the first subscription and unregistered by Disconnect before
 * the marshaller is released.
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
    /// Stands for an object's IOnlineOperation in another application domain and calls it through its marshaller.
    /// </summary>
    internal class OnlineOperationProxy : ProxyBase, IOnlineOperation
    {
        internal OnlineOperationProxy(IOnlineOperationRemoteable marshaller)
        {
            // Stored as given, with no null check; every member calls through it.
            WrappedMarshaller = marshaller;
        }

        internal IOnlineOperationRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // Unregistering the sink calls the marshaller, so it comes before the marshaller's
                // own Disconnect; a remoting exception there skips that Disconnect.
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

        public SupportedTransfer SupportedTransfers
        {
            get
            {
                // Unlike the other members, this value comes back directly, with no carrier to
                // unwrap.
                return WrappedMarshaller.SupportedTransfers;
            }
        }

        public IAsyncResult BeginReadDataFromDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // A null callback becomes an empty delegate so the holder always has a target when the
            // read completes.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // The progress holder is given asyncState too; with no progress callback, null is sent
            // instead of a holder.
            var calleeAsyncResult = WrappedMarshaller.BeginReadDataFromDevice(progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // Set after the remote Begin returns, since the caller-side carrier wraps the callee's
            // result.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelReadDataFromDevice(IAsyncResult asyncResult)
        {
            // The cast accepts only carriers from this proxy's Begin methods; any other
            // IAsyncResult throws InvalidCastException, and null throws NullReferenceException.
            WrappedMarshaller.CancelReadDataFromDevice(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public void EndReadDataFromDevice(IAsyncResult asyncResult)
        {
            WrappedMarshaller.EndReadDataFromDevice(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginWriteDataToDevice(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            var calleeAsyncResult = WrappedMarshaller.BeginWriteDataToDevice(progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelWriteDataToDevice(IAsyncResult asyncResult)
        {
            WrappedMarshaller.CancelWriteDataToDevice(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public void EndWriteDataToDevice(IAsyncResult asyncResult)
        {
            WrappedMarshaller.EndWriteDataToDevice(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            var calleeAsyncResult = WrappedMarshaller.BeginReadDeviceStatus(progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public DeviceStatus EndReadDeviceStatus(IAsyncResult asyncResult)
        {
            // The status comes back as a carrier; a null carrier yields a null DeviceStatus.
            var result = WrappedMarshaller.EndReadDeviceStatus(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            return result == null ? null : result.Get();
        }

        /// <summary>
        /// Guards _deviceStatusChanged and _eventSink, so subscribing and disconnecting do not
        /// interleave.
        /// </summary>
        private readonly object _eventLock = new object();
        /// <summary>
        /// Null before the first subscription and after DisconnectEventSink.
        /// </summary>
        private EventSink _eventSink;

        private DeviceStatusChangedEventHandler _deviceStatusChanged;

        public event DeviceStatusChangedEventHandler DeviceStatusChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _deviceStatusChanged += value;
                    // Only the first add since the last disconnect creates and registers a sink;
                    // later adds reuse it.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing the last handler keeps the sink registered; its callbacks then see
                    // a null field and raise nothing.
                    _deviceStatusChanged -= value;
                }
            }
        }

        /// <summary>
        /// Holds no lock itself and relies on the add accessor holding _eventLock, so two threads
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
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, IOnlineOperationEventSink
        {
            private readonly OnlineOperationProxy _proxy;

            public EventSink(OnlineOperationProxy proxy)
            {
                _proxy = proxy;
            }

            public void DeviceStatusChanged(Guid dtmSystemTag, ParameterCarrier<DeviceStatus> newDeviceStatus)
            {
                // The delegate is copied to a local, read without the lock, so a concurrent remove
                // cannot leave a null to invoke between the check and the call.
                var handler = _proxy._deviceStatusChanged;
                if (handler != null)
                {
                    // A null status carrier is passed to handlers as a null DeviceStatus.
                    handler(dtmSystemTag, newDeviceStatus == null ? null : newDeviceStatus.Get());
                }
            }
        }
    }
}
