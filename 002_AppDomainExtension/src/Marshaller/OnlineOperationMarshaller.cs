/*
 * Exposes the device read, write and status operations of an object in this domain to another
 * domain, together with its device-status change event. The three asynchronous operations follow
 * the same sequence. Begin wraps the caller's callback and optional progress holder, starts the
 * real call, records the IAsyncResult in the shared table and returns a carrier id; Cancel looks
 * up that id without removing it; End looks it up and removes it. Status changes reach remote
 * sinks through a per-instance sink list that subscribes to the real event while at least one sink
 * is registered.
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
    /// Offers an object's IOnlineOperation across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class OnlineOperationMarshaller : MarshallerBase<IOnlineOperation>, IOnlineOperationRemoteable
    {
        internal OnlineOperationMarshaller(IOnlineOperation realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// Returned as is, without a carrier, unlike the other results here.
        /// </summary>
        public SupportedTransfer SupportedTransfers
        {
            get
            {
                return RealObject.SupportedTransfers;
            }
        }

        public CalleAsyncResultCarrier BeginReadDataFromDevice(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // When no progress holder is given, the real object receives a null progress callback.
            var asyncResult = RealObject.BeginReadDataFromDevice(progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            // The IAsyncResult is recorded before SetReady is called, so the id can be resolved by
            // the time the holder is marked ready. All the Begin methods here use this order.
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelReadDataFromDevice(CalleAsyncResultCarrier asyncResult)
        {
            // The entry stays in the table, so EndReadDataFromDevice must still be called with the
            // same carrier afterwards.
            RealObject.CancelReadDataFromDevice(GetAsyncResult(asyncResult, false));
        }

        public void EndReadDataFromDevice(CalleAsyncResultCarrier asyncResult)
        {
            // The entry is removed here, so a second End with this carrier fails with
            // ArgumentException instead of reaching the real object.
            RealObject.EndReadDataFromDevice(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginWriteDataToDevice(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginWriteDataToDevice(progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelWriteDataToDevice(CalleAsyncResultCarrier asyncResult)
        {
            RealObject.CancelWriteDataToDevice(GetAsyncResult(asyncResult, false));
        }

        public void EndWriteDataToDevice(CalleAsyncResultCarrier asyncResult)
        {
            RealObject.EndWriteDataToDevice(GetAsyncResult(asyncResult, true));
        }

        public CalleAsyncResultCarrier BeginReadDeviceStatus(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginReadDeviceStatus(progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        /// <summary>
        /// No Cancel method exists for the status read; the result is only taken out of the table
        /// by this End call.
        /// </summary>
        public ParameterCarrier<DeviceStatus> EndReadDeviceStatus(CalleAsyncResultCarrier asyncResult)
        {
            // A carrier that was already ended, or that came from another domain's table, throws
            // before the real object is called.
            var result = RealObject.EndReadDeviceStatus(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }

        /// <summary>
        /// Holds the sinks of this marshaller only; a sink added through another marshaller of the
        /// same object is not in this list. The list is also used as its own lock.
        /// </summary>
        private readonly List<IOnlineOperationEventSink> _eventSinks = new List<IOnlineOperationEventSink>();

        public void AddEventSink(IOnlineOperationEventSink sink)
        {
            lock (_eventSinks)
            {
                // DeviceStatusChanged is attached only on the first registration, so the handler
                // runs once per event regardless of how many sinks there are.
                if (_eventSinks.Count == 0)
                {
                    RealObject.DeviceStatusChanged += HandleDeviceStatusChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IOnlineOperationEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // The count is checked after the removal. Removing an unknown sink from an empty
                // list therefore also reaches the detach.
                if (_eventSinks.Count == 0)
                {
                    RealObject.DeviceStatusChanged -= HandleDeviceStatusChanged;
                }
            }
        }

        private void HandleDeviceStatusChanged(Guid dtmSystemTag, DeviceStatus newDeviceStatus)
        {
            IOnlineOperationEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // The sinks are called from a copy taken under the lock, so callbacks run without
                // holding it and can change the list.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // Each sink receives its own carrier of the new status.
                eventSink.DeviceStatusChanged(dtmSystemTag, ParameterCarrierFactory.Create(newDeviceStatus));
            }
        }
    }
}
