/*
 * Stands in locally for a remote channel collection. Both property reads are named remote gets,
 * while ChannelsChanged is kept locally; its accessors tie the handler list to the base class's
 * keep-alive and collection checks, and RaiseEvent delivers remote notifications to it.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;
using Fdt.Dtm.Channels;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class ChannelsRemoteProxy : RemoteProxyBase, IChannels
    {
        private ChannelsChangedEventHandler _channelsChanged;
        /// <summary>
        /// One lock serializes changes to the handler field with the check that follows each
        /// change.
        /// </summary>
        private readonly object _eventHandlerLock = new object();


        public ChannelsRemoteProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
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
                    CheckKeepAlive();
                }
            }
            remove
            {
                lock (_eventHandlerLock)
                {
                    _channelsChanged -= value;
                    // Runs only when no handler is left; a removal on an already empty field also
                    // lands here, because removing from null yields null.
                    if (_channelsChanged == null)
                    {
                        CheckAllowCollection();
                    }
                }
            }
        }

        CommunicationChannelInfo IChannels.CommunicationChannelInfos
        {
            get { return InvokePropertyGet<CommunicationChannelInfo>("CommunicationChannelInfos"); }
        }

        System.Collections.Generic.IEnumerable<System.Collections.Generic.KeyValuePair<string, ICommunicationChannel>> IChannels.CommunicationChannels
        {
            get { return InvokePropertyGet<System.Collections.Generic.IEnumerable<System.Collections.Generic.KeyValuePair<string, ICommunicationChannel>>>("CommunicationChannels"); }
        }

        internal override InvokeResult RaiseEvent(string eventName, object[] parameters)
        {
            MulticastDelegate handler;
            // The field is read once into a local, and delegates are immutable, so later adds or
            // removals do not change this raise. Unknown names return null.
            switch (eventName)
            {
                case "ChannelsChanged":
                    handler = _channelsChanged;
                    break;
                default:
                    return null;
            }
            return DoRaiseEvent(handler, parameters);
        }

        protected override bool EventsIsRegisted()
        {
            return _channelsChanged != null;
        }
    }
}
