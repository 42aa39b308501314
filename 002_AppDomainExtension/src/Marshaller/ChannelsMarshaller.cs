/*
 * Exposes an IChannels object to callers in another application domain. The channel info is packed
 * into a carrier. The channel collection is turned into an array of key/value pairs whose values
 * are wrapped in CommunicationChannelMarshaller objects. ChannelsChanged notifications are relayed
 * to remote event sinks, and the real object's event is subscribed only while at least one sink is
 * registered.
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
    /// Offers an object's IChannels across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class ChannelsMarshaller : MarshallerBase<IChannels>, IChannelsRemoteable
    {
        internal ChannelsMarshaller(IChannels realObject)
            : base(realObject)
        {
        }

        public ParameterCarrier<CommunicationChannelInfo> CommunicationChannelInfos
        {
            get
            {
                var value = RealObject.CommunicationChannelInfos;
                // The info is read from the real object on every access and packed into a new
                // carrier.
                return ParameterCarrierFactory.Create(value);
            }
        }

        public KeyValuePair<string, ICommunicationChannelRemoteable>[] CommunicationChannels
        {
            get
            {
                var value = RealObject.CommunicationChannels;
                // A null collection yields null. Otherwise each key is kept, each non-null channel
                // is wrapped in a new marshaller and null channels stay null. For example, pairs
                // {"A", c1} and {"B", null} become a two-element array holding a marshaller around
                // c1 and a null. New marshallers are built on every read.
                return value == null ? null : value.Select(it => new KeyValuePair<string, ICommunicationChannelRemoteable>(it.Key, it.Value == null ? null : new CommunicationChannelMarshaller(it.Value))).ToArray();
            }
        }

        /// <summary>
        /// Sinks registered from the other domain, guarded by locking the list itself. Duplicate
        /// entries are kept.
        /// </summary>
        private readonly List<IChannelsEventSink> _eventSinks = new List<IChannelsEventSink>();

        public void AddEventSink(IChannelsEventSink sink)
        {
            lock (_eventSinks)
            {
                // The handler is attached only when the first sink arrives, so it is never
                // attached twice.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ChannelsChanged += HandleChannelsChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(IChannelsEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // The handler is detached once removal leaves the list empty.
                if (_eventSinks.Count == 0)
                {
                    RealObject.ChannelsChanged -= HandleChannelsChanged;
                }
            }
        }

        private void HandleChannelsChanged(Guid dtmSystemTag, CommunicationChannelInfo channelInfo)
        {
            IChannelsEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // A snapshot taken under the lock lets sinks change the list during a notification
                // without affecting this loop.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // The Guid goes as is, while each sink gets its own carrier for the channel info.
                // An exception from one sink stops the remaining calls.
                eventSink.ChannelsChanged(dtmSystemTag, ParameterCarrierFactory.Create(channelInfo));
            }
        }
    }
}
