/*
 * Forwards INetworkData calls from this application domain to a marshaller in another one. Each
 * outgoing value is wrapped with ParameterCarrierFactory.Create, and each returned carrier is
 * unwrapped with Get, so a null carrier becomes a null value. Both events share one EventSink: the
 * first handler added to either event registers the sink with the marshaller, and the other domain
 * then calls the sink, which invokes the delegate stored here. Disconnect unregisters that sink
 * before releasing the marshaller and swallows remoting and unloaded-domain exceptions.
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
    /// Stands for an object's INetworkData in another application domain and calls it through its marshaller.
    /// </summary>
    internal class NetworkDataProxy : ProxyBase, INetworkData
    {
        /// <summary>
        /// The marshaller is stored as given, with no null check; a null one fails only when a
        /// member first calls it.
        /// </summary>
        internal NetworkDataProxy(INetworkDataRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        /// <summary>
        /// Every property, method and event subscription goes through this marshaller, and the
        /// private setter keeps it the one passed to the constructor.
        /// </summary>
        internal INetworkDataRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // Removing the sink is a call on the marshaller, so it runs before the marshaller
                // is disconnected; if that removal throws a remoting exception, the marshaller's
                // Disconnect below is skipped.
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

        public FdtList<BusCategory> ActiveProtocols
        {
            get
            {
                var value = WrappedMarshaller.ActiveProtocols;
                // The marshaller returns a carrier rather than the list itself, and a null carrier
                // maps to a null list.
                return value == null ? null : value.Get();
            }
            set
            {
                WrappedMarshaller.ActiveProtocols = ParameterCarrierFactory.Create(value);
            }
        }

        public AddressInfo GetAddressInfo(Guid protocolId)
        {
            var result = WrappedMarshaller.GetAddressInfo(protocolId);
            return result == null ? null : result.Get();
        }

        public void SetAddressInfo(AddressInfo deviceAddresses)
        {
            WrappedMarshaller.SetAddressInfo(ParameterCarrierFactory.Create(deviceAddresses));
        }

        public NetworkDataInfo GetNetworkDataInfo(Guid protocolId)
        {
            var result = WrappedMarshaller.GetNetworkDataInfo(protocolId);
            return result == null ? null : result.Get();
        }

        public void SetNetworkData(NetworkData networkData)
        {
            WrappedMarshaller.SetNetworkData(ParameterCarrierFactory.Create(networkData));
        }

        /// <summary>
        /// Guards both handler fields and _eventSink, so adds, removes and disconnects do not
        /// interleave.
        /// </summary>
        private readonly object _eventLock = new object();
        /// <summary>
        /// Null until the first handler is added, and again after DisconnectEventSink; one instance
        /// serves both events.
        /// </summary>
        private EventSink _eventSink;

        private AddressInfoChangedEventHandler _addressInfoChanged;

        public event AddressInfoChangedEventHandler AddressInfoChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _addressInfoChanged += value;
                    // Runs on every add, but only the first add since the last disconnect creates
                    // a sink: adding to AddressInfoChanged and then to NetworkDataInfoChanged
                    // registers one sink, not two.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing the last handler leaves the sink registered; its callbacks then
                    // find a null field and raise nothing.
                    _addressInfoChanged -= value;
                }
            }
        }

        private NetworkDataInfoChangedEventHandler _networkDataInfoChanged;

        public event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _networkDataInfoChanged += value;
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    _networkDataInfoChanged -= value;
                }
            }
        }

        /// <summary>
        /// Takes no lock of its own; both add accessors call it while holding _eventLock, which
        /// keeps two threads from registering two sinks.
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
                    WrappedMarshaller.RemoveEventSink(_eventSink);
                    _eventSink.Disconnect();
                    // Clearing the field lets a later add create and register a fresh sink.
                    _eventSink = null;
                }
            }
        }

        /// <summary>
        /// Receives the events of the object in the other domain and raises them to this proxy's handlers.
        /// </summary>
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, INetworkDataEventSink
        {
            private readonly NetworkDataProxy _proxy;

            public EventSink(NetworkDataProxy proxy)
            {
                _proxy = proxy;
            }

            public void AddressInfoChanged(Guid dtmSystemTag, Guid protocolId, ParameterCarrier<FdtList<IdReference>> changedDeviceAddresses)
            {
                // The field is read once, without _eventLock, into a local, so a handler removed
                // on another thread between the null check and the call cannot leave a null
                // delegate to invoke.
                var handler = _proxy._addressInfoChanged;
                if (handler != null)
                {
                    // The changed addresses arrive as a carrier; a null carrier is passed on as a
                    // null list.
                    handler(dtmSystemTag, protocolId, changedDeviceAddresses == null ? null : changedDeviceAddresses.Get());
                }
            }

            public void NetworkDataInfoChanged(Guid dtmSystemTag, Guid protocolId, ParameterCarrier<FdtList<IdReference>> changedNetworkDataItems)
            {
                var handler = _proxy._networkDataInfoChanged;
                if (handler != null)
                {
                    handler(dtmSystemTag, protocolId, changedNetworkDataItems == null ? null : changedNetworkDataItems.Get());
                }
            }
        }
    }
}
