/*
 * Exposes the process data of an object in this domain to another domain. Reading the data is
 * asynchronous: Begin records the real IAsyncResult under a new id in the shared table, and End
 * removes it and wraps the ProcessDataInfo in a carrier. Signal settings pass through
 * synchronously as plain values. ProcessDataChanged events are forwarded to the sinks registered
 * through this marshaller, and the real event is attached only while that list is not empty.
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
    /// Offers an object's IProcessData across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class ProcessDataMarshaller : MarshallerBase<IProcessData>, IProcessDataRemoteable
    {
        internal ProcessDataMarshaller(IProcessData realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// The protocol id is passed through unchanged, since a Guid crosses the boundary without a
        /// carrier.
        /// </summary>
        public CalleAsyncResultCarrier BeginGetProcessData(Guid protocolId, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            var asyncResult = RealObject.BeginGetProcessData(protocolId, asyncCallback.GetAsyncCallback(), null);
            // The table entry is created before SetReady, so the id resolves as soon as the holder
            // is marked ready.
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public ParameterCarrier<ProcessDataInfo> EndGetProcessData(CalleAsyncResultCarrier asyncResult)
        {
            // An unknown or already-ended carrier makes the lookup throw ArgumentException before
            // the real End runs.
            var result = RealObject.EndGetProcessData(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }

        /// <summary>
        /// All four arguments are plain values, so they are forwarded without any carrier.
        /// </summary>
        public void SetIOSignalInfo(Guid protocolId, string id, string frameApplicationTag, bool isLocked)
        {
            RealObject.SetIOSignalInfo(protocolId, id, frameApplicationTag, isLocked);
        }

        /// <summary>
        /// Holds the sinks of this instance and also serves as the lock for them. Duplicates are
        /// allowed, and each copy is notified.
        /// </summary>
        private readonly List<IProcessDataEventSink> _eventSinks = new List<IProcessDataEventSink>();

        public void AddEventSink(IProcessDataEventSink sink)
        {
            lock (_eventSinks)
            {
                // ProcessDataChanged is attached only when the first sink arrives, so one real
                // event produces one pass over the sinks.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ProcessDataChanged += HandleProcessDataChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IProcessDataEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // The real event is detached once the list is empty. For example, after two adds
                // of the same sink, the first removal leaves a count of 1 and notifications
                // continue.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ProcessDataChanged -= HandleProcessDataChanged;
                }
            }
        }

        private void HandleProcessDataChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos)
        {
            IProcessDataEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // Only the copy is used outside the lock, so sinks that change the list during the
                // callback do not affect this pass.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // Each sink gets a separate carrier of the changed signal references.
                eventSink.ProcessDataChanged(dtmSystemTag, protocolId, ParameterCarrierFactory.Create(changedIOSignalInfos));
            }
        }
    }
}
