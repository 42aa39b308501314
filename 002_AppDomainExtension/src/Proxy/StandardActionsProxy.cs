/*
 * Forwards standard-action queries and invocations to a marshaller in another application domain
 * and relays the item-set change event back. The first handler added to
 * StandardActionItemSetChanged creates one EventSink and registers it with the marshaller. When
 * the other side reports a change, the sink reads the proxy's current delegate. Removing a handler
 * only changes the delegate. The sink stays registered until Disconnect removes it, disconnects it
 * and clears the field, under the same lock that the event accessors use.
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
    /// Stands for an object's IStandardActions in another application domain and calls it through its marshaller.
    /// </summary>
    internal class StandardActionsProxy : ProxyBase, IStandardActions
    {
        internal StandardActionsProxy(IStandardActionsRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IStandardActionsRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // This runs before the marshaller's Disconnect, so RemoveEventSink is called on a
                // marshaller that is not yet disconnected.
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

        public FdtList<StandardActionItem> ActionItemSet
        {
            get
            {
                var value = WrappedMarshaller.ActionItemSet;
                // Each read fetches a new carrier from the marshaller; a null carrier gives null.
                return value == null ? null : value.Get();
            }
        }

        public void InvokeStandardAction(StandardActionId actionId)
        {
            WrappedMarshaller.InvokeStandardAction(actionId);
        }

        /// <summary>
        /// Guards both the handler delegate and _eventSink; ConnectEventSink relies on its caller
        /// already holding this lock.
        /// </summary>
        private readonly object _eventLock = new object();
        /// <summary>
        /// Null until the first handler is added, and null again after DisconnectEventSink.
        /// </summary>
        private EventSink _eventSink;

        private StandardActionHandler _standardActionItemSetChanged;

        public event StandardActionHandler StandardActionItemSetChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _standardActionItemSetChanged += value;
                    // This is called on every add, but the null check inside means only the first
                    // add creates and registers a sink. For example, adding three handlers gives
                    // one sink.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing the last handler leaves the sink registered; later events then find
                    // a null delegate and raise nothing.
                    _standardActionItemSetChanged -= value;
                }
            }
        }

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
                    // Clearing the field lets a handler added later register a fresh sink.
                    _eventSink = null;
                }
            }
        }

        /// <summary>
        /// Receives the events of the object in the other domain and raises them to this proxy's handlers.
        /// </summary>
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, IStandardActionsEventSink
        {
            private readonly StandardActionsProxy _proxy;

            /// <summary>
            /// Holds the proxy so that each incoming event reads the proxy's delegate at that
            /// moment, not a copy taken at registration.
            /// </summary>
            public EventSink(StandardActionsProxy proxy)
            {
                _proxy = proxy;
            }

            public void StandardActionItemSetChanged(ParameterCarrier<FdtList<StandardActionItem>> newActionItemSet)
            {
                // The delegate is copied to a local, so a handler removed between the null check
                // and the call cannot make it null.
                var handler = _proxy._standardActionItemSetChanged;
                if (handler != null)
                {
                    // A null carrier reaches handlers as null; otherwise the list is unwrapped
                    // from it.
                    handler(newActionItemSet == null ? null : newActionItemSet.Get());
                }
            }
        }
    }
}
