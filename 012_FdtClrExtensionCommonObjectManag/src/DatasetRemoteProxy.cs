/*
 * Proxy for a remote IDataset. Format id, data dictionaries and transaction calls go to the remote
 * object by name as synchronous calls. The three transaction events are stored in local delegates
 * that RaiseEvent fires when the remote side reports them by name. All three events share one lock
 * for subscription changes; every add calls CheckKeepAlive, and a remove that empties its own
 * event calls CheckAllowCollection even if the other events still have handlers.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame.Storage;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class DatasetRemoteProxy : RemoteProxyBase, IDataset
    {
        /// <summary>
        /// These delegate fields back the explicit interface events, and RaiseEvent reads them.
        /// </summary>
        private TransactionStartedEventHandler _transactionStarted;
        private TransactionCommittedEventHandler _transactionCommitted;
        private TransactionClosedEventHandler _transactionClosed;
        /// <summary>
        /// One lock guards all three handler fields, so adds and removes on different events are
        /// serialised against each other too.
        /// </summary>
        private readonly object _eventHandlerLock = new object();

        public DatasetRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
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

                    if (_transactionStarted == null)
                        CheckAllowCollection();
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

                    if (_transactionCommitted == null)
                        CheckAllowCollection();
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
                        CheckAllowCollection();
                }
            }
        }

        Guid IDataset.FormatId
        {
            get { return InvokePropertyGet<Guid>("FormatId"); }
            // FormatId is the only settable property; a set becomes a remote property set, not a
            // local field write.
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

        /// <summary>
        /// The base helper produces the LockResult from the remote return value.
        /// </summary>
        LockResult IDataset.StartTransaction()
        {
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

        /// <summary>
        /// Each known event name selects its delegate, which is passed with the raw parameters to
        /// DoRaiseEvent; a name not in the switch returns null.
        /// </summary>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate @delegate;

            switch (eventName)
            {
                case "TransactionStarted":
                    @delegate = _transactionStarted;
                    break;
                case "TransactionCommitted":
                    @delegate = _transactionCommitted;
                    break;
                case "TransactionClosed":
                    @delegate = _transactionClosed;
                    break;
                default:
                    return null;
            }

            return DoRaiseEvent(@delegate, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            // True if any of the three events has a subscriber.
            return _transactionStarted != null || _transactionCommitted != null || _transactionClosed != null;
        }
    }
}
