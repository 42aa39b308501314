/*
 * Reads the communication, subscription, scanning and sub-topology sub-objects and the supported
 * protocol list of a remote communication channel, each as a named remote property get. No fields
 * hold the results, so every access calls InvokePropertyGet again.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CommunicationChannelRemoteProxy : RemoteProxyBase, ICommunicationChannel
    {
        public CommunicationChannelRemoteProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        ICommunication ICommunicationChannel.Communication
        {
            get { return InvokePropertyGet<ICommunication>("Communication"); }
        }

        ISubscription ICommunicationChannel.Subscription
        {
            get { return InvokePropertyGet<ISubscription>("Subscription"); }
        }

        IScanning ICommunicationChannel.Scanning
        {
            get { return InvokePropertyGet<IScanning>("Scanning"); }
        }

        /// <summary>
        /// Unlike the interface handled by CommunicationChannelProxyRemoteProxy, this one also
        /// exposes SubTopology, fetched the same way.
        /// </summary>
        ISubTopology ICommunicationChannel.SubTopology
        {
            get { return InvokePropertyGet<ISubTopology>("SubTopology"); }
        }

        FdtList<Fdt.BusCategory> ICommunicationChannel.SupportedProtocols
        {
            get { return InvokePropertyGet<FdtList<Fdt.BusCategory>>("SupportedProtocols"); }
        }
    }
}
