/*
 * Stands in locally for a remote dataset. FormatId, InstanceData and BulkData are named remote
 * property reads, with FormatId also writable, and the transaction methods are synchronous remote
 * calls. The three transaction events are held locally behind one shared lock. Their accessors
 * call the base class's keep-alive and collection checks, RaiseEvent routes an incoming event name
 * to the matching handler list, and EventsIsRegisted reports whether any list has subscribers.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame.Storage;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class DatasetRemoteProxy : RemoteProxyBase, IDataset
    {
        private TransactionStartedEventHandler _transactionStarted;
        private TransactionCommittedEventHandler _transactionCommitted;
        private TransactionClosedEventHandler _transactionClosed;
        /// <summary>
        /// A single lock covers all three handler fields, so an add on one event and a removal on
        /// another cannot interleave between a field change and its check.
        /// </summary>
        private readonly object _eventHandlerLock = new object();

        public DatasetRemoteProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        event TransactionStartedEventHandler IDataset.TransactionStarted
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _transactionStarted += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _transactionStarted -= value;
                    // This test looks only at TransactionStarted: removing its last handler calls
                    // CheckAllowCollection even when TransactionCommitted or TransactionClosed
                    // still have handlers.
                    if (_transactionStarted == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event TransactionCommittedEventHandler IDataset.TransactionCommitted
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _transactionCommitted += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _transactionCommitted -= value;
                    // Same rule for TransactionCommitted alone; removing from an already null
                    // field also yields null and reaches the check.
                    if (_transactionCommitted == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        event TransactionClosedEventHandler IDataset.TransactionClosed
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _transactionClosed += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _transactionClosed -= value;
                    if (_transactionClosed == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        Guid IDataset.FormatId
        {
            get { return InvokePropertyGet<Guid>("FormatId"); }
            // The set is sent as a remote property set, and no field here holds the value, so a
            // later get goes through InvokePropertyGet again.
            set { InvokePropertySet("FormatId", value); }
        }

        IDataSubsetDictionary IDataset.InstanceData
        {
            get { return InvokePropertyGet<IDataSubsetDictionary>("InstanceData"); }
        }

        IDataSubsetDictionary IDataset.BulkData
        {
            get { return InvokePropertyGet<IDataSubsetDictionary>("BulkData"); }
        }

        LockResult IDataset.StartTransaction()
        {
            // The LockResult comes back from the remote side as the typed result of the
            // synchronous call.
            return InvokeSynchroneousMethod<LockResult>("StartTransaction");
        }

        void IDataset.CommitTransaction()
        {
            InvokeSynchroneousMethodVoid("CommitTransaction");
        }

        void IDataset.CloseTransaction(bool commitData)
        {
            InvokeSynchroneousMethodVoid("CloseTransaction", commitData);
        }

        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate handler;
            // Names are matched exactly and case-sensitively against the three event names;
            // anything else returns null without raising.
            switch (eventName)
            {
                case "TransactionStarted":
                    handler = _transactionStarted;
                    break;
                case "TransactionCommitted":
                    handler = _transactionCommitted;
                    break;
                case "TransactionClosed":
                    handler = _transactionClosed;
                    break;
                default:
                    return null;
            }
            return DoRaiseEvent(handler, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            // True when at least one of the three events has a handler; a single subscribed event
            // is enough.
            return _transactionStarted != null
                   || _transactionCommitted != null
                   || _transactionClosed != null;
        }
    }
}
