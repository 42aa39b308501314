/*
 * Exposes the wrapped IChannels: both property reads go through a property interactor made for
 * each read. The ChannelsChanged event of the wrapped object is relayed to this interactor's own
 * subscribers. AddEventHandlers attaches the relay and RemoveEventHandlers detaches it.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using System.Collections.Generic;
using Fdt.Communication;
using Fdt.Dtm.Channels;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts IChannels.
    /// </summary>
    internal class ChannelsInteractor : Interactor<IChannels>, IChannels
    {
        public event ChannelsChangedEventHandler ChannelsChanged;

        public CommunicationChannelInfo CommunicationChannelInfos
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                // The read is passed as a lambda rather than a value, so the wrapped getter runs
                // inside PropertyGet instead of before it.
                return propertyInteractor.PropertyGet("CommunicationChannelInfos", () => WrappedObject.CommunicationChannelInfos);
            }
        }

        public IEnumerable<KeyValuePair<string, ICommunicationChannel>> CommunicationChannels
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("CommunicationChannels", () => WrappedObject.CommunicationChannels);
            }
        }

        private void InvokeChannelsChanged(Guid dtmSystemTag, CommunicationChannelInfo channelInfo)
        {
            IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
            // The public event field is passed as it stands, so it is null when nobody has
            // subscribed to this interactor.
            eventInteractor.EventInvoke("ChannelsChanged", ChannelsChanged, dtmSystemTag, channelInfo);
        }

        protected override void AddEventHandlers()
        {
            // The same method group must be used in RemoveEventHandlers; otherwise the wrapped
            // object keeps a delegate that points back to this interactor.
            WrappedObject.ChannelsChanged += InvokeChannelsChanged;
        }

        protected override void RemoveEventHandlers()
        {
            WrappedObject.ChannelsChanged -= InvokeChannelsChanged;
        }
    }
}
