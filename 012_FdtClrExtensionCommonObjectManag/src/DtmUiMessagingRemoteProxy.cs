/*
 * Stands in for an IDtmUiMessaging object built from an ObjectReference, a managed object table
 * and an invocation object, all handed to RemoteProxyBase, and passes every property read and
 * asynchronous call to base helpers under the interface member's name. Four event fields keep
 * local subscribers; every add and remove runs under one shared lock, calls CheckKeepAlive after
 * an add and CheckAllowCollection once that event's list becomes empty. Incoming event names reach
 * RaiseEvent, which picks the matching field and hands it to DoRaiseEvent, while EventsIsRegisted
 * reports whether any of the four still has a handler. SendMessages follows a Begin, optional
 * Cancel, End order, tied together by the IAsyncResult that Begin returns.
 */
using System;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class DtmUiMessagingRemoteProxy : RemoteProxyBase, IDtmUiMessaging
    {
        #region Private Fields

        /// <summary>
        /// Each field holds the local multicast list for one event and is null while that event has
        /// no subscribers; the remove accessors and EventsIsRegisted rely on that null.
        /// </summary>
        private TransactionStartedEventHandler _transactionStarted;
        private TransactionCommittedEventHandler _transactionCommitted;
        private TransactionClosedEventHandler _transactionClosed;
        private DtmUiEventOccuredEventHandler _dtmSpecificEventOccured;

        /// <summary>
        /// One lock serves all four events, so changing a list and the keep-alive or collection
        /// check that follows happen as one step for the whole proxy.
        /// </summary>
        private readonly object _eventHandlerLock = new object();

        #endregion

        #region Constructor

        public DtmUiMessagingRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion

        #region IDtmUiMessaging Public Events

        /// <summary>
        /// Adding a null handler leaves the list unchanged but still calls CheckKeepAlive; removing
        /// a handler that was never added leaves the list as it was, and if it is already null
        /// CheckAllowCollection runs again.
        /// </summary>
        event TransactionStartedEventHandler IDtmUiMessaging.TransactionStarted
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
        event TransactionCommittedEventHandler IDtmUiMessaging.TransactionCommitted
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
        event TransactionClosedEventHandler IDtmUiMessaging.TransactionClosed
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
        event DtmUiEventOccuredEventHandler IDtmUiMessaging.DtmSpecificEventOccured
        {
            add
            {
                lock (_eventHandlerLock)
                {
                   _dtmSpecificEventOccured += value;
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                   _dtmSpecificEventOccured -= value;
                   if (_dtmSpecificEventOccured == null)
                        CheckAllowCollection();
                }
            }
        }

        #endregion

        #region IDtmUiMessaging Public Properties

        DtmMessageTypes IDtmUiMessaging.UiMessageTypes
        {
            // Each read calls InvokePropertyGet again; nothing is cached in this class.
            get { return InvokePropertyGet<DtmMessageTypes>("UiMessageTypes"); }
        }

        #endregion

        #region IDtmUiMessaging Public Methods

        IAsyncResult IDtmUiMessaging.BeginSendMessages(FdtList<DtmRequestMessage> requests, ProgressCallback<FdtList<DtmResponseMessage>> progress, AsyncCallback callback, object asyncState)
        {
            // The first type argument matches the progress payload and the EndSendMessages result,
            // the second the request list type.
            return InvokeBeginAsyncMethod<FdtList<DtmResponseMessage>, FdtList<DtmRequestMessage>>("BeginSendMessages", requests, progress, callback, asyncState);
        }
        void IDtmUiMessaging.CancelSendMessages(IAsyncResult asyncResult)
        {
            // Needs the IAsyncResult returned by BeginSendMessages, the same object
            // EndSendMessages takes.
            InvokeCancelAsyncMethod("CancelSendMessages", asyncResult);
        }
        FdtList<DtmResponseMessage> IDtmUiMessaging.EndSendMessages(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FdtList<DtmResponseMessage>>("EndSendMessages", asyncResult);
        }

        #endregion

        #region RemoteProxyBase

        /// <summary>
        /// Returns null for any name other than the four event names; matching is exact and
        /// case-sensitive, so "transactionStarted" also yields null.
        /// </summary>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate eventToRaise;
            switch (eventName)
            {
                case "TransactionStarted":
                    // The field is read once into a local; delegates are immutable, so a subscribe
                    // or unsubscribe on another thread after this read does not change the list
                    // being raised.
                    eventToRaise = _transactionStarted;
                    break;
                case "TransactionCommitted":
                    eventToRaise = _transactionCommitted;
                    break;
                case "TransactionClosed":
                    eventToRaise = _transactionClosed;
                    break;
                case "DtmSpecificEventOccured":
                    eventToRaise = _dtmSpecificEventOccured;
                    break;
                default:
                    return null;
            }

            // A known event with no subscribers passes a null delegate on to DoRaiseEvent.
            return DoRaiseEvent(eventToRaise, parameters);
        }

        /// <summary>
        /// True while any one list is non-null; for example, a subscriber only on TransactionClosed
        /// still gives true.
        /// </summary>
        protected override bool EventsIsRegisted()
        {
            return _transactionStarted != null || _transactionCommitted != null || _transactionClosed != null || _dtmSpecificEventOccured != null;
        }

        #endregion
    }
}
