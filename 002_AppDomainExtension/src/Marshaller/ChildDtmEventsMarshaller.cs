/*
 * Relays change notifications about child DTMs from another application domain to the
 * IChildDtmEvents object in this domain. Guids pass through unchanged. Lists of changed items
 * arrive in ParameterCarrier objects and are unpacked with Get() before the call, a null carrier
 * becoming a null list.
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
    /// Offers an object's IChildDtmEvents across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class ChildDtmEventsMarshaller : MarshallerBase<IChildDtmEvents>, IChildDtmEventsRemoteable
    {
        /// <summary>
        /// The real object goes to the base class, which exposes it as RealObject.
        /// </summary>
        internal ChildDtmEventsMarshaller(IChildDtmEvents realObject)
            : base(realObject)
        {
        }

        public void AddressInfoChanged(Guid childDtmSystemTag, Guid protocolId)
        {
            // An address change carries only the child's tag and the protocol id, with no item
            // list.
            RealObject.AddressInfoChanged(childDtmSystemTag, protocolId);
        }

        public void NetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, ParameterCarrier<FdtList<IdReference>> changedNetworkDataItems)
        {
            // Network data changes name both the protocol and the changed items, so the real
            // object gets all three values.
            RealObject.NetworkDataInfoChanged(childDtmSystemTag, protocolId, changedNetworkDataItems == null ? null : changedNetworkDataItems.Get());
        }

        public void ProcessDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, ParameterCarrier<FdtList<IdReference>> changedIOSignalInfos)
        {
            // Same shape as the network data notification, but the list holds the changed IO
            // signal infos.
            RealObject.ProcessDataInfoChanged(childDtmSystemTag, protocolId, changedIOSignalInfos == null ? null : changedIOSignalInfos.Get());
        }

        public void InstanceDataInfoChanged(Guid childDtmSystemTag, ParameterCarrier<FdtList<IdReference>> changedAccessbileData)
        {
            // The instance and device data notifications carry no protocol id, only the child's
            // tag and the changed items.
            RealObject.InstanceDataInfoChanged(childDtmSystemTag, changedAccessbileData == null ? null : changedAccessbileData.Get());
        }

        public void InstanceDataValueChanged(Guid childDtmSystemTag, ParameterCarrier<FdtList<IdReference>> changedAccessbileData)
        {
            // Value changes and info changes of instance data are separate calls with the same
            // arguments. Each one reaches the matching method on the real object.
            RealObject.InstanceDataValueChanged(childDtmSystemTag, changedAccessbileData == null ? null : changedAccessbileData.Get());
        }

        public void DeviceDataInfoChanged(Guid childDtmSystemTag, ParameterCarrier<FdtList<IdReference>> changedAccessbileData)
        {
            // The device data list is unpacked the same way, with null staying null.
            RealObject.DeviceDataInfoChanged(childDtmSystemTag, changedAccessbileData == null ? null : changedAccessbileData.Get());
        }

        public void GeneralChildDataChanged(Guid childDtmSystemTag)
        {
            // A general change carries nothing but the child's tag.
            RealObject.GeneralChildDataChanged(childDtmSystemTag);
        }
    }
}
