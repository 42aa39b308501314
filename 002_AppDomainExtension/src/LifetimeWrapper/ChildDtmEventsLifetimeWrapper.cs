/*
 * Implements IChildDtmEvents by relaying each child-change notification to a ChildDtmEventsProxy
 * held by the base class. Each method passes its child system tag, protocol id and id-reference
 * list on unchanged and returns nothing. The wrapper adds no filtering, ordering or buffering, so
 * notifications reach the proxy in the order and on the thread they are called.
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

namespace AppDomainExtension.LifetimeWrapper
{
    /// <summary>
    /// Hands out an object's IChildDtmEvents in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class ChildDtmEventsLifetimeWrapper : LifetimeWrapperBase<ChildDtmEventsProxy>, IChildDtmEvents
    {
        internal ChildDtmEventsLifetimeWrapper(ChildDtmEventsProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// Only the tag and protocol id are passed; address changes carry no list of changed items.
        /// </summary>
        public void AddressInfoChanged(Guid childDtmSystemTag, Guid protocolId)
        {
            Proxy.AddressInfoChanged(childDtmSystemTag, protocolId);
        }

        /// <summary>
        /// The changed-items list goes to the proxy as the same reference, and null or empty lists
        /// are not special-cased here.
        /// </summary>
        public void NetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            Proxy.NetworkDataInfoChanged(childDtmSystemTag, protocolId, changedNetworkDataItems);
        }

        public void ProcessDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos)
        {
            Proxy.ProcessDataInfoChanged(childDtmSystemTag, protocolId, changedIOSignalInfos);
        }

        /// <summary>
        /// The instance-data, value and device-data variants below share this shape: a tag plus
        /// changed item ids, with no protocol id.
        /// </summary>
        public void InstanceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            Proxy.InstanceDataInfoChanged(childDtmSystemTag, changedAccessbileData);
        }

        public void InstanceDataValueChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            Proxy.InstanceDataValueChanged(childDtmSystemTag, changedAccessbileData);
        }

        public void DeviceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            Proxy.DeviceDataInfoChanged(childDtmSystemTag, changedAccessbileData);
        }

        /// <summary>
        /// Carries only the tag and no item list.
        /// </summary>
        public void GeneralChildDataChanged(Guid childDtmSystemTag)
        {
            Proxy.GeneralChildDataChanged(childDtmSystemTag);
        }
    }
}
