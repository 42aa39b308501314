/*
 * Implements ICommunicationChannel by reading each property from a remote object by name. Every
 * access to Communication, Subscription, Scanning, SubTopology or SupportedProtocols becomes one
 * remote property get, and nothing is cached, so repeated reads repeat the remote call.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CommunicationChannelRemoteProxy : RemoteProxyBase, ICommunicationChannel
    {
        public CommunicationChannelRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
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

        ISubTopology ICommunicationChannel.SubTopology
        {
            get { return InvokePropertyGet<ISubTopology>("SubTopology"); }
        }

        Fdt.FdtList<BusCategory> ICommunicationChannel.SupportedProtocols
        {
            // The remote member is selected by this string alone, so it has to match the remote
            // property's name.
            get { return InvokePropertyGet<Fdt.FdtList<BusCategory>>("SupportedProtocols"); }
        }
    }
}
