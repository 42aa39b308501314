/*
 * Makes a local IDataset usable from another application domain: its format id, its InstanceData
 * and BulkData dictionaries, its transaction calls and its transaction events. Each dictionary
 * read returns a new DataSubsetDictionaryMarshaller. Events are fanned out to a list of
 * IDatasetEventSink objects maintained by AddEventSink and RemoveEventSink. The marshaller holds
 * one subscription to the real dataset's three transaction events for as long as that list is
 * non-empty, and each handler relays its event to a snapshot of the list.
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
    /// Offers an object's IDataset across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DatasetMarshaller : MarshallerBase<IDataset>, IDatasetRemoteable
    {
        internal DatasetMarshaller(IDataset realObject)
            : base(realObject)
        {
        }

        public Guid FormatId
        {
            get
            {
                return RealObject.FormatId;
            }
            set
            {
                RealObject.FormatId = value;
            }
        }

        public IDataSubsetDictionaryRemoteable InstanceData
        {
            get
            {
                var value = RealObject.InstanceData;
                // A new dictionary marshaller is built on every read; a null from the real dataset
                // stays null.
                return value == null ? null : new DataSubsetDictionaryMarshaller(value);
            }
        }

        public IDataSubsetDictionaryRemoteable BulkData
        {
            get
            {
                var value = RealObject.BulkData;
                return value == null ? null : new DataSubsetDictionaryMarshaller(value);
            }
        }

        /// <summary>
        /// Start, commit and close are forwarded one to one; the LockResult from the real
        /// StartTransaction is returned as it is.
        /// </summary>
        public LockResult StartTransaction()
        {
            return RealObject.StartTransaction();
        }

        public void CommitTransaction()
        {
            RealObject.CommitTransaction();
        }

        public void CloseTransaction(bool commitData)
        {
            // The commitData flag is passed through unchanged to the real dataset.
            RealObject.CloseTransaction(commitData);
        }

        /// <summary>
        /// Guarded by locking the list itself. The list may hold the same sink more than once, in
        /// which case that sink is notified once per entry and has to be removed as many times.
        /// </summary>
        private readonly List<IDatasetEventSink> _eventSinks = new List<IDatasetEventSink>();

        public void AddEventSink(IDatasetEventSink sink)
        {
            lock (_eventSinks)
            {
                // The real events are subscribed only on the change from zero sinks to one, so
                // further sinks never attach a second set of handlers.
                if (_eventSinks.Count == 0)
                {
                    RealObject.TransactionStarted += HandleTransactionStarted;
                    RealObject.TransactionCommitted += HandleTransactionCommitted;
                    RealObject.TransactionClosed += HandleTransactionClosed;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IDatasetEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // The handlers are detached once the list is empty after a removal; the check runs
                // after every removal, including one for a sink that was not in the list.
                if (_eventSinks.Count == 0)
                {
                    RealObject.TransactionStarted -= HandleTransactionStarted;
                    RealObject.TransactionCommitted -= HandleTransactionCommitted;
                    RealObject.TransactionClosed -= HandleTransactionClosed;
                }
            }
        }

        private void HandleTransactionStarted()
        {
            IDatasetEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // Copying under the lock and calling outside it lets sinks be added or removed
                // during delivery without changing this loop; a sink removed meanwhile still
                // receives the current event. A sink that throws stops delivery to the sinks after
                // it.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                eventSink.TransactionStarted();
            }
        }

        private void HandleTransactionCommitted(FdtList<DataSubsetInfo> subsetsChanged)
        {
            IDatasetEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // A separate carrier is created for each sink from the same list of changed
                // subsets.
                eventSink.TransactionCommitted(ParameterCarrierFactory.Create(subsetsChanged));
            }
        }

        private void HandleTransactionClosed()
        {
            IDatasetEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                eventSink.TransactionClosed();
            }
        }
    }
}
