/*
 * Wraps a function-listing object in another domain behind IFunction: it forwards the FunctionInfo
 * read and relays the FunctionsChanged event. Event delivery uses one EventSink per proxy. The
 * first handler added creates the sink and registers it with the marshaller, and the sink's method
 * then invokes whatever handlers are attached at that moment. Disconnect first unregisters and
 * drops the sink under the lock that guards the handlers, then releases the marshaller.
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
    /// Stands for an object's IFunction in another application domain and calls it through its marshaller.
    /// </summary>
    internal class FunctionProxy : ProxyBase, IFunction
    {
        internal FunctionProxy(IFunctionRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IFunctionRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // The sink is removed before the marshaller is released. If removal throws one of
                // the caught exceptions, the remaining steps, including the marshaller's
                // Disconnect, are skipped.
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

        public FunctionInfo FunctionInfo
        {
            get
            {
                var value = WrappedMarshaller.FunctionInfo;
                return value == null ? null : value.Get();
            }
        }

        /// <summary>
        /// Guards the handler delegate and _eventSink together, so that adding a handler and
        /// creating the sink happen as one step.
        /// </summary>
        private readonly object _eventLock = new object();
        private EventSink _eventSink;

        private FunctionsChangedEventHandler _functionsChanged;

        public event FunctionsChangedEventHandler FunctionsChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _functionsChanged += value;
                    // This runs on every add, but ConnectEventSink creates and registers a sink
                    // only once.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing the last handler leaves the sink registered; only Disconnect
                    // unregisters it.
                    _functionsChanged -= value;
                }
            }
        }

        /// <summary>
        /// Takes no lock of its own; its only caller is the add accessor, which already holds
        /// _eventLock, so concurrent adds cannot create two sinks.
        /// </summary>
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
                    // Unregisters from the marshaller first, then disconnects the sink itself and
                    // clears the field, so a later add creates and registers a new sink.
                    WrappedMarshaller.RemoveEventSink(_eventSink);
                    _eventSink.Disconnect();
                    _eventSink = null;
                }
            }
        }

        /// <summary>
        /// Receives the events of the object in the other domain and raises them to this proxy's handlers.
        /// </summary>
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, IFunctionEventSink
        {
            private readonly FunctionProxy _proxy;

            public EventSink(FunctionProxy proxy)
            {
                _proxy = proxy;
            }

            public void FunctionsChanged(Guid dtmSystemTag, ParameterCarrier<FunctionInfo> functions)
            {
                // The field is copied to a local before the null check, so a handler removed
                // between the check and the call cannot cause a null invocation. The read takes no
                // lock.
                var handler = _proxy._functionsChanged;
                if (handler != null)
                {
                    handler(dtmSystemTag, functions == null ? null : functions.Get());
                }
            }
        }
    }
}
