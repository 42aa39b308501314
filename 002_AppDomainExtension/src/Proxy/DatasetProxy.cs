/*
 * Forwards an IDataset in another application domain: its format id, its two subset dictionaries,
 * its transaction calls and three transaction events. Each read of a dictionary wraps it in a new
 * DataSubsetDictionaryProxy. Event handlers are kept here in delegate fields. The first handler
 * added for any of the three events registers a single EventSink with the marshaller, and that
 * sink raises whichever fields are set. The sink is removed only by Disconnect, not when the last
 * handler is removed.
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
    /// Stands for an object's IDataset in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DatasetProxy : ProxyBase, IDataset
    {
        internal DatasetProxy(IDatasetRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IDatasetRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // The sink is removed first, while the marshaller is still connected, because
                // removing it is itself a call on the marshaller. If that call throws one of the
                // caught exceptions, WrappedMarshaller.Disconnect is skipped as well.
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

        public Guid FormatId
        {
            get
            {
                return WrappedMarshaller.FormatId;
            }
            set
            {
                WrappedMarshaller.FormatId = value;
            }
        }

        public IDataSubsetDictionary InstanceData
        {
            get
            {
                var value = WrappedMarshaller.InstanceData;
                // A new proxy is made on every read, and null gives null; BulkData below works the
                // same way.
                return value == null ? null : new DataSubsetDictionaryProxy(value);
            }
        }

        public IDataSubsetDictionary BulkData
        {
            get
            {
                var value = WrappedMarshaller.BulkData;
                return value == null ? null : new DataSubsetDictionaryProxy(value);
            }
        }

        public LockResult StartTransaction()
        {
            // The LockResult from the other domain is returned as it is, with no carrier involved.
            return WrappedMarshaller.StartTransaction();
        }

        public void CommitTransaction()
        {
            WrappedMarshaller.CommitTransaction();
        }

        public void CloseTransaction(bool commitData)
        {
            WrappedMarshaller.CloseTransaction(commitData);
        }

        /// <summary>
        /// Guards the three handler fields and _eventSink, so concurrent adds create at most one
        /// sink.
        /// </summary>
        private readonly object _eventLock = new object();
        /// <summary>
        /// Null until the first handler is added, and null again after DisconnectEventSink.
        /// </summary>
        private EventSink _eventSink;

        private TransactionStartedEventHandler _transactionStarted;

        public event TransactionStartedEventHandler TransactionStarted
        {
            add
            {
                lock (_eventLock)
                {
                    _transactionStarted += value;
                    // The first add of any of the three events registers the shared sink. Later
                    // adds find it already set and do nothing more.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing the last handler leaves the sink registered. The sink then finds
                    // this field null and raises nothing.
                    _transactionStarted -= value;
                }
            }
        }

        private TransactionCommittedEventHandler _transactionCommitted;

        public event TransactionCommittedEventHandler TransactionCommitted
        {
            add
            {
                lock (_eventLock)
                {
                    _transactionCommitted += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _transactionCommitted -= value;
                }
            }
        }

        private TransactionClosedEventHandler _transactionClosed;

        public event TransactionClosedEventHandler TransactionClosed
        {
            add
            {
                lock (_eventLock)
                {
                    _transactionClosed += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _transactionClosed -= value;
                }
            }
        }

        private void ConnectEventSink()
        {
            // Callers already hold _eventLock, and this null check makes registration happen only
            // once.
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
                    // The order is to unregister from the marshaller, release the sink itself, and
                    // then clear the field, so a later add would register a new sink.
                    WrappedMarshaller.RemoveEventSink(_eventSink);
                    _eventSink.Disconnect();
                    _eventSink = null;
                }
            }
        }

        /// <summary>
        /// Receives the events of the object in the other domain and raises them to this proxy's handlers.
        /// </summary>
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, IDatasetEventSink
        {
            private readonly DatasetProxy _proxy;

            public EventSink(DatasetProxy proxy)
            {
                _proxy = proxy;
            }

            public void TransactionStarted()
            {
                // The field is copied to a local before the check, so a handler removed on another
                // thread between the check and the call cannot turn the call into a call on null.
                // No lock is taken here.
                var handler = _proxy._transactionStarted;
                if (handler != null)
                {
                    handler();
                }
            }

            public void TransactionCommitted(ParameterCarrier<FdtList<DataSubsetInfo>> subsetsChanged)
            {
                var handler = _proxy._transactionCommitted;
                if (handler != null)
                {
                    // The changed subset list arrives in a carrier and is unwrapped here; a null
                    // carrier passes null to the handlers.
                    handler(subsetsChanged == null ? null : subsetsChanged.Get());
                }
            }

            public void TransactionClosed()
            {
                var handler = _proxy._transactionClosed;
                if (handler != null)
                {
                    handler();
                }
            }
        }
    }
}
