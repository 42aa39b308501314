/*
 * Wraps a remote callback object as a local AbortCallback delegate: CreateDelegate hands out a
 * delegate bound to Callback, and each call forwards the AbortMessage to the remote side through
 * InvokeCallbackVoid.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class AbortCallbackProxy : CallbackProxyBase
    {
        public AbortCallbackProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        public override System.Delegate CreateDelegate()
        {
            return new AbortCallback(Callback);
        }

        private void Callback(AbortMessage abortMessage)
        {
            InvokeCallbackVoid(abortMessage);
        }
    }
}
