/*
 * Exposes the INetworkData of an object in this domain to callers in another domain. Incoming
 * ParameterCarrier arguments are unwrapped with Get, with a null carrier passed on as null, and
 * every returned value is wrapped with ParameterCarrierFactory.Create. Change notifications flow
 * the other way. The first INetworkDataEventSink to register attaches this marshaller to the real
 * object's AddressInfoChanged and NetworkDataInfoChanged events, and the removal that empties the
 * list detaches it. Each raised event is forwarded to every sink registered at that moment. The
 * sink list belongs to this marshaller instance and is guarded by a lock on itself.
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
    /// Offers an object's INetworkData across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class NetworkDataMarshaller : MarshallerBase<INetworkData>, INetworkDataRemoteable
    {
        internal NetworkDataMarshaller(INetworkData realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// The getter wraps whatever list the real object returns, even a null one. The setter
        /// hands the real object null when the carrier itself is null, instead of calling Get on
        /// it.
        /// </summary>
        public ParameterCarrier<FdtList<BusCategory>> ActiveProtocols
        {
            get
            {
                var value = RealObject.ActiveProtocols;
                return ParameterCarrierFactory.Create(value);
            }
            set
            {
                RealObject.ActiveProtocols = value == null ? null : value.Get();
            }
        }

        public ParameterCarrier<AddressInfo> GetAddressInfo(Guid protocolId)
        {
            var result = RealObject.GetAddressInfo(protocolId);
            return ParameterCarrierFactory.Create(result);
        }

        public void SetAddressInfo(ParameterCarrier<AddressInfo> deviceAddresses)
        {
            // A null carrier reaches the real object as a null argument, so null handling is left
            // to the real object.
            RealObject.SetAddressInfo(deviceAddresses == null ? null : deviceAddresses.Get());
        }

        public ParameterCarrier<NetworkDataInfo> GetNetworkDataInfo(Guid protocolId)
        {
            var result = RealObject.GetNetworkDataInfo(protocolId);
            return ParameterCarrierFactory.Create(result);
        }

        public void SetNetworkData(ParameterCarrier<NetworkData> networkData)
        {
            RealObject.SetNetworkData(networkData == null ? null : networkData.Get());
        }

        /// <summary>
        /// Holds the sinks registered through this marshaller and also serves as the lock for the
        /// subscribe and unsubscribe decisions. A sink added twice is stored twice, so it is called
        /// twice for each event.
        /// </summary>
        private readonly List<INetworkDataEventSink> _eventSinks = new List<INetworkDataEventSink>();

        public void AddEventSink(INetworkDataEventSink sink)
        {
            lock (_eventSinks)
            {
                // The real-object events are attached only when the count moves from 0 to 1, so
                // each handler is attached at most once however many sinks join.
                if (_eventSinks.Count == 0)
                {
                    RealObject.AddressInfoChanged += HandleAddressInfoChanged;
                    RealObject.NetworkDataInfoChanged += HandleNetworkDataInfoChanged;
                }
                _eventSinks.Add(sink);
            }
        }

        public void RemoveEventSink(INetworkDataEventSink sink)
        {
            lock (_eventSinks)
            {
                _eventSinks.Remove(sink);
                // Detaching happens only when the count reaches 0. For example, with sinks A and
                // B, removing A leaves a count of 1 and the events stay attached; removing B then
                // drops the count to 0 and detaches them.
                if (_eventSinks.Count == 0)
                {
                    RealObject.AddressInfoChanged -= HandleAddressInfoChanged;
                    RealObject.NetworkDataInfoChanged -= HandleNetworkDataInfoChanged;
                }
            }
        }

        private void HandleAddressInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses)
        {
            INetworkDataEventSink[] eventSinks;
            lock (_eventSinks)
            {
                // The sinks are copied under the lock and then called outside it. A sink can
                // therefore add or remove sinks during its callback without disturbing the loop. A
                // sink removed after the copy still receives this event.
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                // A separate carrier of the changed list is created for each sink.
                eventSink.AddressInfoChanged(dtmSystemTag, protocolId, ParameterCarrierFactory.Create(changedDeviceAddresses));
            }
        }

        private void HandleNetworkDataInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            INetworkDataEventSink[] eventSinks;
            lock (_eventSinks)
            {
                eventSinks = _eventSinks.ToArray();
            }

            foreach (var eventSink in eventSinks)
            {
                eventSink.NetworkDataInfoChanged(dtmSystemTag, protocolId, ParameterCarrierFactory.Create(changedNetworkDataItems));
            }
        }
    }
}
