/*
 * Exposes the process image of an object in this domain to another domain. The bus-master list is
 * read and written through carriers, while getting and setting the image info run asynchronously.
 * Each Begin records the real IAsyncResult under a new id in the table shared by all marshallers;
 * End resolves and removes it, and Cancel resolves it without removing it. Signal settings pass
 * through synchronously. ProcessImageChanged events reach the sinks registered through this
 * instance, and the real event stays attached only while at least one sink is registered.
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
    /// Offers an object's IProcessImage across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class ProcessImageMarshaller : MarshallerBase<IProcessImage>, IProcessImageRemoteable
    {
        internal ProcessImageMarshaller(IProcessImage realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// The getter wraps the real list in a new carrier on every read, so each read yields a
        /// separate carrier.
        /// </summary>
        public ParameterCarrier<FdtList<BusMasterInfo>> BusMasterInfo
        {
            get
            {
                var value = RealObject.BusMasterInfo;
                return ParameterCarrierFactory.Create(value);
            }
            set
            {
                // A null carrier clears the value by passing null to the real object, instead of
                // calling Get on it.
                RealObject.BusMasterInfo = value == null ? null : value.Get();
            }
        }

        /// <summary>
        /// A null progress holder means that no progress callback is passed to the real object; the
        /// master id is passed as a plain string.
        /// </summary>
        public CalleAsyncResultCarrier BeginGetProcessImageInfo(string masterId, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginGetProcessImageInfo(masterId, progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            // The result is recorded before SetReady, so Cancel or End can find the id as soon as
            // the holder is marked ready.
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void CancelGetProcessImageInfo(CalleAsyncResultCarrier asyncResult)
        {
            // The entry is kept, so EndGetProcessImageInfo must still follow with the same
            // carrier.
            RealObject.CancelGetProcessImageInfo(GetAsyncResult(asyncResult, false));
        }

        public ParameterCarrier<ProcessImageInfo> EndGetProcessImageInfo(CalleAsyncResultCarrier asyncResult)
        {
            // Ending removes the entry, so a second End with the same carrier throws
            // ArgumentException.
            var result = RealObject.EndGetProcessImageInfo(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }

        public CalleAsyncResultCarrier BeginSetProcessImageInfo(string masterId, ParameterCarrier<ProcessImageInfo> processImageDescription, CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // The description and the progress holder are unwrapped independently, and either may
            // be null. This operation has no Cancel counterpart.
            var asyncResult = RealObject.BeginSetProcessImageInfo(masterId, processImageDescription == null ? null : processImageDescription.Get(), progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public void EndSetProcessImageInfo(CalleAsyncResultCarrier asyncResult)
        {
            RealObject.EndSetProcessImageInfo(GetAsyncResult(asyncResult, true));
        }

        /// <summary>
        /// The arguments are forwarded without carriers because all of them are plain values.
        /// </summary>
        public void SetIOSignalInfo(string id, string frameApplicationTag, bool isLocked)
        {
            RealObject.SetIOSignalInfo(id, frameApplicationTag, isLocked);
        }

        /// <summary>
        /// Holds the sinks of this instance and also serves as their lock. A sink added through
        /// another marshaller of the same object is not stored here.
        /// </summary>
        private readonly List<IProcessImageEventSink> _eventSinks = new List<IProcessImageEventSink>();

        public void AddEventSink(IProcessImageEventSink sink)
        {
            lock (_eventSinks)
            {
                // The handler is attached only on the first registration, so adding more sinks
                // does not multiply the calls.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ProcessImageChanged += HandleProcessImageChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IProcessImageEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // The handler is detached when the last sink leaves. For example, with two sinks,
                // the first removal leaves a count of 1 and the handler stays attached.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ProcessImageChanged -= HandleProcessImageChanged;
                }
            }
        }

        private void HandleProcessImageChanged(Guid dtmSystemTag, string masterId, FdtList<IdReference> changedProcessImageItems)
        {
            IProcessImageEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // The sinks are called from a copy taken under the lock, so the callbacks run
                // without the lock held.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // A new carrier of the changed items is created for each sink.
                eventSink.ProcessImageChanged(dtmSystemTag, masterId, ParameterCarrierFactory.Create(changedProcessImageItems));
            }
        }
    }
}
