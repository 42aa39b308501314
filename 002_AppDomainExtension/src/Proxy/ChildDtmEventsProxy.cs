/*
 * Forwards notifications about a child DTM's changed data from this application domain to an
 * IChildDtmEvents in another domain. Each call passes the child's Guid, and where the signature
 * has one the protocol Guid, as values. Every FdtList of changed IdReference items is wrapped in a
 * parameter carrier first. Calls flow only outward, so there is no event sink, and Disconnect just
 * releases the marshaller.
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
    /// Stands for an object's IChildDtmEvents in another application domain and calls it through its marshaller.
    /// </summary>
    internal class ChildDtmEventsProxy : ProxyBase, IChildDtmEvents
    {
        internal ChildDtmEventsProxy(IChildDtmEventsRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IChildDtmEventsRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // Remoting and unloaded-domain errors are swallowed, so releasing a proxy whose
                // other side is gone does not throw.
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        public void AddressInfoChanged(Guid childDtmSystemTag, Guid protocolId)
        {
            // Only Guids are passed, so nothing needs wrapping.
            WrappedMarshaller.AddressInfoChanged(childDtmSystemTag, protocolId);
        }

        public void NetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            // The list of changed network data items is wrapped with
            // ParameterCarrierFactory.Create; a null list is handed to the factory as is.
            WrappedMarshaller.NetworkDataInfoChanged(childDtmSystemTag, protocolId, ParameterCarrierFactory.Create(changedNetworkDataItems));
        }

        public void ProcessDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos)
        {
            WrappedMarshaller.ProcessDataInfoChanged(childDtmSystemTag, protocolId, ParameterCarrierFactory.Create(changedIOSignalInfos));
        }

        public void InstanceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            // This method and the two that follow differ only in which marshaller method receives
            // the wrapped list.
            WrappedMarshaller.InstanceDataInfoChanged(childDtmSystemTag, ParameterCarrierFactory.Create(changedAccessbileData));
        }

        public void InstanceDataValueChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            WrappedMarshaller.InstanceDataValueChanged(childDtmSystemTag, ParameterCarrierFactory.Create(changedAccessbileData));
        }

        public void DeviceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            WrappedMarshaller.DeviceDataInfoChanged(childDtmSystemTag, ParameterCarrierFactory.Create(changedAccessbileData));
        }

        public void GeneralChildDataChanged(Guid childDtmSystemTag)
        {
            // Carries no list, only the child's Guid.
            WrappedMarshaller.GeneralChildDataChanged(childDtmSystemTag);
        }
    }
}
