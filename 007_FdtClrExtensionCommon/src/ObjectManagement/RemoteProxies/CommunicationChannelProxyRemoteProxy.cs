/*
 * Reads the communication, subscription and scanning sub-objects and the supported protocol list
 * of a remote channel proxy, each as a named remote property get. The class keeps no fields, so
 * every access calls InvokePropertyGet again.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;
using Fdt.Frame;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CommunicationChannelProxyRemoteProxy : RemoteProxyBase, ICommunicationChannelProxy
    {
        public CommunicationChannelProxyRemoteProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        /// <summary>
        /// The type argument differs per property, while the name string identifies the remote
        /// member and must match it.
        /// </summary>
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

        FdtList<Fdt.BusCategory> ICommunicationChannelProxy.SupportedProtocols
        {
            get { return InvokePropertyGet<FdtList<Fdt.BusCategory>>("SupportedProtocols"); }
        }
    }
}
