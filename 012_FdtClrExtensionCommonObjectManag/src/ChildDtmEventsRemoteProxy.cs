/*
 * Forwards each IChildDtmEvents notification to a remote object as a synchronous void call, using
 * the interface method's own name and passing its arguments unchanged and in order. The child DTM
 * system tag always comes first; the protocol id follows for the address, network-data and
 * process-data notifications, and the list of changed id references comes last where present. The
 * class declares no fields or event handlers of its own.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class ChildDtmEventsRemoteProxy : RemoteProxyBase, IChildDtmEvents
    {
        public ChildDtmEventsRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        void IChildDtmEvents.AddressInfoChanged(Guid childDtmSystemTag, Guid protocolId)
        {
            InvokeSynchroneousMethodVoid("AddressInfoChanged", childDtmSystemTag, protocolId);
        }

        void IChildDtmEvents.NetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            InvokeSynchroneousMethodVoid("NetworkDataInfoChanged", childDtmSystemTag, protocolId, changedNetworkDataItems);
        }

        void IChildDtmEvents.ProcessDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos)
        {
            InvokeSynchroneousMethodVoid("ProcessDataInfoChanged", childDtmSystemTag, protocolId, changedIOSignalInfos);
        }

        /// <summary>
        /// The instance, instance-value and device data notifications carry no protocol id, only
        /// the tag and the changed items.
        /// </summary>
        void IChildDtmEvents.InstanceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            InvokeSynchroneousMethodVoid("InstanceDataInfoChanged", childDtmSystemTag, changedAccessbileData);
        }

        void IChildDtmEvents.InstanceDataValueChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            InvokeSynchroneousMethodVoid("InstanceDataValueChanged", childDtmSystemTag, changedAccessbileData);
        }

        void IChildDtmEvents.DeviceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            InvokeSynchroneousMethodVoid("DeviceDataInfoChanged", childDtmSystemTag, changedAccessbileData);
        }

        void IChildDtmEvents.GeneralChildDataChanged(Guid childDtmSystemTag)
        {
            // Only the system tag is sent; there is no list of changed items.
            InvokeSynchroneousMethodVoid("GeneralChildDataChanged", childDtmSystemTag);
        }
    }
}
