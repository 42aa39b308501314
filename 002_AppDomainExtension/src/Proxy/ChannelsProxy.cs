/*
 * Presents an IChannels that lives in another application domain as a local object. Channel info
 * is unwrapped from its carrier. Each remote communication channel is wrapped in a new
 * CommunicationChannelProxy and keyed by the same name. The ChannelsChanged event is relayed
 * through one private EventSink. It is registered with the marshaller when the first handler is
 * added and unregistered by Disconnect. The sink unwraps the channel info before calling the
 * handlers.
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
    /// Stands for an object's IChannels in another application domain and calls it through its marshaller.
    /// </summary>
    internal class ChannelsProxy : ProxyBase, IChannels
    {
        internal ChannelsProxy(IChannelsRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IChannelsRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // The event sink is unregistered before the marshaller is released. Errors from a
                // domain that is already gone are ignored.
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

        public CommunicationChannelInfo CommunicationChannelInfos
        {
            get
            {
                var value = WrappedMarshaller.CommunicationChannelInfos;
                return value == null ? null : value.Get();
            }
        }

        public IEnumerable<KeyValuePair<string, ICommunicationChannel>> CommunicationChannels
        {
            get
            {
                var value = WrappedMarshaller.CommunicationChannels;
                // The remote pairs are copied into a list at once, so each read of this property
                // builds new proxies, while enumerating one result twice reuses the same ones. A
                // null channel in a pair stays null instead of getting a proxy.
                return value == null ? null : value.Select(it => new KeyValuePair<string, ICommunicationChannel>(it.Key, it.Value == null ? null : new CommunicationChannelProxy(it.Value))).ToList();
            }
        }

        /// <summary>
        /// Guards _channelsChanged and _eventSink together, so add and Disconnect see a consistent
        /// pair.
        /// </summary>
        private readonly object _eventLock = new object();
        private EventSink _eventSink;

        private ChannelsChangedEventHandler _channelsChanged;

        public event ChannelsChangedEventHandler ChannelsChanged
        {
            add
            {
                lock (_eventLock)
                {
                    _channelsChanged += value;
                    // Every add calls this, but only the first add, or the first after Disconnect,
                    // registers a sink.
                    ConnectEventSink();
                }
            }
            remove
            {
                lock (_eventLock)
                {
                    // Removing a handler never unregisters the sink, even when none remain.
                    _channelsChanged -= value;
                }
            }
        }

        private void ConnectEventSink()
        {
            // Relies on the caller holding _eventLock; without it, two first adds could each
            // register a sink.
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
                    // Unregister, then disconnect, then clear the field, so a later add starts
                    // from a clean state.
                    WrappedMarshaller.RemoveEventSink(_eventSink);
                    _eventSink.Disconnect();
                    _eventSink = null;
                }
            }
        }

        /// <summary>
        /// Receives the events of the object in the other domain and raises them to this proxy's handlers.
        /// </summary>
        private sealed class EventSink : AppDomainExtension.Carriers.CallerHolderBase, IChannelsEventSink
        {
            private readonly ChannelsProxy _proxy;

            public EventSink(ChannelsProxy proxy)
            {
                _proxy = proxy;
            }

            public void ChannelsChanged(Guid dtmSystemTag, ParameterCarrier<CommunicationChannelInfo> channelInfo)
            {
                // Copies the delegate to a local so a concurrent remove cannot null it between the
                // check and the call.
                var handler = _proxy._channelsChanged;
                if (handler != null)
                {
                    // The DTM's Guid passes as a value; only the channel info is unwrapped, and a
                    // null carrier gives a null info.
                    handler(dtmSystemTag, channelInfo == null ? null : channelInfo.Get());
                }
            }
        }
    }
}
