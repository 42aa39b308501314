/*
 * Implements ICommunicationChannelProxy over a remote object: each property read is a separate
 * remote property get by name, so the Communication, Subscription and Scanning interfaces and the
 * supported protocol list are fetched anew every time. Unlike CommunicationChannelRemoteProxy, it
 * has no SubTopology property.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;
using Fdt.Frame;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CommunicationChannelProxyRemoteProxy : RemoteProxyBase, ICommunicationChannelProxy
    {
        public CommunicationChannelProxyRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        ICommunication ICommunicationChannelProxy.Communication
        {
            get { return InvokePropertyGet<ICommunication>("Communication"); }
        }

        ISubscription ICommunicationChannelProxy.Subscription
        {
            get { return InvokePropertyGet<ISubscription>("Subscription"); }
        }

        IScanning ICommunicationChannelProxy.Scanning
        {
            get { return InvokePropertyGet<IScanning>("Scanning"); }
        }

        Fdt.FdtList<Fdt.BusCategory> ICommunicationChannelProxy.SupportedProtocols
        {
            get { return InvokePropertyGet<Fdt.FdtList<Fdt.BusCategory>>("SupportedProtocols"); }
        }
    }
}
