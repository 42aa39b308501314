/*
 * Represents a non-modal UI function from another application domain and adds state queries,
 * action sets and three change events to the control-function proxy. Property reads go straight to
 * the marshaller, with the action sets wrapped in their own proxies. Events are bridged by one
 * lazily created EventSink: the first subscription to any event registers it with the marshaller,
 * the remote object then calls its methods, and each method invokes the handler delegate stored on
 * this proxy. Subscribing and the sink's registration and removal are serialized by a single lock,
 * and Disconnect unregisters the sink before releasing the marshaller.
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
    /// Stands for an object's IDtmUiFunctionNonModal in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DtmUiFunctionNonModalProxy : DtmUiControlFunctionProxy, IDtmUiFunctionNonModal
    {
        /// <summary>
        /// The marshaller's type guarantees that the casts to IDtmUiFunctionNonModalRemoteable in
        /// this class succeed.
        /// </summary>
        internal DtmUiFunctionNonModalProxy(IDtmUiFunctionNonModalRemoteable marshaller)
            : base(marshaller)
        {
        }

        public override void Disconnect()
        {
            // The sink is removed first because RemoveEventSink is a call on the marshaller, which
            // base.Disconnect then releases.
            DisconnectEventSink();
            base.Disconnect();
        }

        public UiOperationMode OperationMode
        {
            get
            {
                // Enum and state values are returned as the marshaller gives them, with no carrier
                // or wrapper.
                return ((IDtmUiFunctionNonModalRemoteable)WrappedMarshaller).OperationMode;
            }
        }

        public ParametersSummaryState CurrentParameterSummaryState
        {
            get
            {
                return ((IDtmUiFunctionNonModalRemoteable)WrappedMarshaller).CurrentParameterSummaryState;
            }
        }

        public DataSource CurrentDataSource
        {
            get
            {
                return ((IDtmUiFunctionNonModalRemoteable)WrappedMarshaller).CurrentDataSource;
            }
        }

        public IApplicationSpecificActions CustomActions
        {
            get
            {
                var value = ((IDtmUiFunctionNonModalRemoteable)WrappedMarshaller).CustomActions;
                // Custom and standard actions get a new proxy on each read; null is passed
                // through.
                return value == null ? null : new ApplicationSpecificActionsProxy(value);
            }
        }

        public IStandardActions StandardActions
        {
            get
            {
                var value = ((IDtmUiFunctionNonModalRemoteable)WrappedMarshaller).StandardActions;
                return value == null ? null : new StandardActionsProxy(value);
            }
        }

        /// <summary>
        /// Guards the three handler fields and _eventSink, so adding handlers and creating or
        /// dropping the sink cannot interleave between threads.
        /// </summary>
        private readonly object _eventLock = new object();
        /// <summary>
        /// Null until the first handler is added to any event, and again after DisconnectEventSink;
        /// at most one sink is registered at a time.
        /// </summary>
        private EventSink _eventSink;

        /// <summary>
        /// Handlers are kept in this domain rather than sent across; the single sink calls them.
        /// </summary>
        private DataSourceChangedHandler _dataSourceChanged;

        public event DataSourceChangedHandler DataSourceChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _dataSourceChanged += value;
                    // Called on every add, but only the first creates a sink, so later
                    // subscriptions to this or the other events reuse it.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing handlers never unregisters the sink; with no handlers left,
                    // incoming events find a null delegate and are ignored, and the sink stays
                    // until Disconnect.
                    _dataSourceChanged -= value;
                }
            }
        }

        private ParametersSummaryStateChangedHandler _parametersSummaryStateChanged;

        public event ParametersSummaryStateChangedHandler ParametersSummaryStateChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _parametersSummaryStateChanged += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _parametersSummaryStateChanged -= value;
                }
            }
        }

        private ServiceModeActiveChangedHandler _serviceModeActiveChanged;

        public event ServiceModeActiveChangedHandler ServiceModeActiveChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _serviceModeActiveChanged += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _serviceModeActiveChanged -= value;
                }
            }
        }

        /// <summary>
        /// Has no lock of its own and relies on being called from the add accessors while
        /// _eventLock is held, since the null check and the registration are not atomic on their
        /// own.
        /// </summary>
        private void ConnectEventSink()
        {
            if (_eventSink == null)
            {
                _eventSink = new EventSink(this);
                ((IDtmUiFunctionNonModalRemoteable)WrappedMarshaller).AddEventSink(_eventSink);
            }
        }

        private void DisconnectEventSink()
        {
            // Takes the same lock as the add accessors, so a subscription cannot register a new
            // sink halfway through this teardown.
            lock (_eventLock)
            {
                if (_eventSink != null)
                {
                    ((IDtmUiFunctionNonModalRemoteable)WrappedMarshaller).RemoveEventSink(_eventSink);
                    // After unregistering remotely, the sink itself is disconnected and the field
                    // cleared, so a later subscription builds and registers a fresh sink.
                    _eventSink.Disconnect();
                    _eventSink = null;
                }
            }
        }

        /// <summary>
        /// Receives the events of the object in the other domain and raises them to this proxy's handlers.
        /// </summary>
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, IDtmUiFunctionNonModalEventSink
        {
            /// <summary>
            /// The sink holds its proxy and reads the proxy's private handler fields directly,
            /// which the nested class is allowed to do.
            /// </summary>
            private readonly DtmUiFunctionNonModalProxy _proxy;

            public EventSink(DtmUiFunctionNonModalProxy proxy)
            {
                _proxy = proxy;
            }

            public void DataSourceChanged(DataSource newDataSource)
            {
                // The delegate is copied to a local before the null check, so a handler removed on
                // another thread between the check and the call cannot turn it into a null
                // invocation.
                var handler = _proxy._dataSourceChanged;
                if (handler != null)
                {
                    handler(newDataSource);
                }
            }

            public void ParametersSummaryStateChanged(ParametersSummaryState newSummaryState)
            {
                var handler = _proxy._parametersSummaryStateChanged;
                if (handler != null)
                {
                    handler(newSummaryState);
                }
            }

            public void ServiceModeActiveChanged(bool serviceModeIsActive, string descriptor)
            {
                var handler = _proxy._serviceModeActiveChanged;
                if (handler != null)
                {
                    // Both the flag and the descriptor string are forwarded to the handler
                    // unchanged.
                    handler(serviceModeIsActive, descriptor);
                }
            }
        }
    }
}
