/*
 * Proxy for a remote IChannels object. Both properties are fetched from the remote object by name
 * on every read, while the ChannelsChanged event is held locally and fired when the remote side
 * calls RaiseEvent with its name. Subscription changes are serialised by one lock and report to
 * the base class on every add and when the last handler leaves.
 */
using System;
using System.Collections.Generic;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;
using Fdt.Communication;
using Fdt.Dtm.Channels;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class ChannelsRemoteProxy : RemoteProxyBase, IChannels
    {
        private ChannelsChangedEventHandler _channelsChanged;
        private readonly object _eventHandlerLock = new object();

        public ChannelsRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        event ChannelsChangedEventHandler IChannels.ChannelsChanged
        {
            add
            {
                lock (_eventHandlerLock)
                {
                    _channelsChanged += value;
                    // Every added handler triggers this base-class check, not just the first one.
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _channelsChanged -= value;

                    // CheckAllowCollection runs only when no handlers remain.
                    if (_channelsChanged == null)
                        CheckAllowCollection();
                }
            }
        }

        CommunicationChannelInfo IChannels.CommunicationChannelInfos
        {
            // Each read is a new remote call; nothing is cached here.
            get { return InvokePropertyGet<CommunicationChannelInfo>("CommunicationChannelInfos"); }
        }

        IEnumerable<KeyValuePair<string, ICommunicationChannel>> IChannels.CommunicationChannels
        {
            get { return InvokePropertyGet<IEnumerable<KeyValuePair<string, ICommunicationChannel>>>("CommunicationChannels"); }
        }

        /// <summary>
        /// Only "ChannelsChanged" is recognised; any other name returns null without raising
        /// anything, and a recognised one goes to DoRaiseEvent with the raw parameters.
        /// </summary>
        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate @delegate;

            switch (eventName)
            {
                case "ChannelsChanged":
                    @delegate = _channelsChanged;
                    break;
                default:
                    return null;
            }

            return DoRaiseEvent(@delegate, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            // Reports whether ChannelsChanged has any subscriber.
            return _channelsChanged != null;
        }
    }
}
