/*
 * Exposes a local IDeviceData to another application domain: the ModifiedInDevice value, three
 * cancellable asynchronous operations (data info, read, write) and two change events. Each
 * operation is a begin, cancel and end sequence in which the carrier returned by Begin identifies
 * the operation for the later Cancel or End. Read and write requests arrive inside
 * ParameterCarriers and are unpacked before forwarding, and their progress holders are typed for
 * FdtList<ResponseInfo> values. Events from the real object are relayed to registered
 * IDeviceDataEventSink objects, and the subscription to the real object is held only while at
 * least one sink is registered.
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
    /// Offers an object's IDeviceData across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DeviceDataMarshaller : MarshallerBase<IDeviceData>, IDeviceDataRemoteable
    {
        internal DeviceDataMarshaller(IDeviceData realObject)
            : base(realObject)
        {
        }

        public ModificationInDevice ModifiedInDevice
        {
            get
            {
                // Read from the real object on every access.
                return RealObject.ModifiedInDevice;
            }
        }

        public CalleAsyncResultCarrier BeginGetDataInfo(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // A null progress holder is forwarded as null; otherwise it is wrapped in a
            // CalleFdtProgressCallbackHolder whose callback the real object receives.
            var asyncResult = RealObject.BeginGetDataInfo(progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            // Readiness is set after the carrier is registered, as in the other Begin methods of
            // this class.
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelGetDataInfo(CalleAsyncResultCarrier asyncResult)
        {
            // The lookup passes false here, while each End method of this class passes true.
            RealObject.CancelGetDataInfo(GetAsyncResult(asyncResult, false));
        }

        public ParameterCarrier<DataInfo> EndGetDataInfo(CalleAsyncResultCarrier asyncResult)
        {
            var result = RealObject.EndGetDataInfo(GetAsyncResult(asyncResult, true));
            // The DataInfo result is packed by ParameterCarrierFactory before it is returned.
            return ParameterCarrierFactory.Create(result);
        }

        public CalleAsyncResultCarrier BeginRead(ParameterCarrier<FdtList<ReadRequest>> readRequests, CallerFdtProgressCallbackHolder<FdtList<ResponseInfo>> progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // Both the request list and the typed progress holder map null to null; a non-null
            // progress holder is wrapped in the generic CalleFdtProgressCallbackHolder so the real
            // object can report FdtList<ResponseInfo> progress values.
            var asyncResult = RealObject.BeginRead(readRequests == null ? null : readRequests.Get(), progress == null ? null : new CalleFdtProgressCallbackHolder<FdtList<ResponseInfo>>(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelRead(CalleAsyncResultCarrier asyncResult)
        {
            RealObject.CancelRead(GetAsyncResult(asyncResult, false));
        }

        public ParameterCarrier<FdtList<ResponseInfo>> EndRead(CalleAsyncResultCarrier asyncResult)
        {
            var result = RealObject.EndRead(GetAsyncResult(asyncResult, true));
            // The response list from the real EndRead is packed into a ParameterCarrier for the
            // return trip.
            return ParameterCarrierFactory.Create(result);
        }

        public CalleAsyncResultCarrier BeginWrite(ParameterCarrier<FdtList<WriteRequest>> writeRequests, CallerFdtProgressCallbackHolder<FdtList<ResponseInfo>> progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // Same shape as BeginRead, carrying write requests instead of read requests.
            var asyncResult = RealObject.BeginWrite(writeRequests == null ? null : writeRequests.Get(), progress == null ? null : new CalleFdtProgressCallbackHolder<FdtList<ResponseInfo>>(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelWrite(CalleAsyncResultCarrier asyncResult)
        {
            // Cancels through the same carrier lookup as CancelRead, with false as the second
            // argument.
            RealObject.CancelWrite(GetAsyncResult(asyncResult, false));
        }

        public ParameterCarrier<FdtList<ResponseInfo>> EndWrite(CalleAsyncResultCarrier asyncResult)
        {
            var result = RealObject.EndWrite(GetAsyncResult(asyncResult, true));
            // The write responses come back in a ParameterCarrier, as for reads.
            return ParameterCarrierFactory.Create(result);
        }

        /// <summary>
        /// Locked on itself whenever it is read or changed. Duplicates are allowed, so a sink added
        /// twice is notified twice.
        /// </summary>
        private readonly List<IDeviceDataEventSink> _eventSinks = new List<IDeviceDataEventSink>();

        public void AddEventSink(IDeviceDataEventSink sink)
        {
            lock (_eventSinks)
            {
                // Subscribes the two real events only when the first sink arrives.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ModifiedInDeviceChanged += HandleModifiedInDeviceChanged;
                    RealObject.DataInfoChanged += HandleDataInfoChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IDeviceDataEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // Unsubscribes both real events as soon as the list is empty after a removal.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ModifiedInDeviceChanged -= HandleModifiedInDeviceChanged;
                    RealObject.DataInfoChanged -= HandleDataInfoChanged;
                }
            }
        }

        private void HandleModifiedInDeviceChanged(Guid dtmSystemTag, bool modifiedInDevice)
        {
            IDeviceDataEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // The snapshot lets sinks register or unregister during delivery without the lock
                // being held across their calls.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // Sinks are called in the order they were added; an exception from one stops
                // delivery to the rest.
                eventSink.ModifiedInDeviceChanged(dtmSystemTag, modifiedInDevice);
            }
        }

        private void HandleDataInfoChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessibleData)
        {
            IDeviceDataEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // The changed id list is wrapped in a new carrier for each sink, while the system
                // tag passes as a plain Guid.
                eventSink.DataInfoChanged(dtmSystemTag, ParameterCarrierFactory.Create(changedAccessibleData));
            }
        }
    }
}
