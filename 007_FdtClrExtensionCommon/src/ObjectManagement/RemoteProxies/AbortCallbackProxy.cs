/*
 * Lets a remote callback object be used as a local AbortCallback delegate: CreateDelegate binds
 * Callback, and each AbortMessage passed in is wrapped and sent to the remote object as an
 * InvokeCallback request typed as AbortMessage.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class AbortCallbackProxy : CallbackProxyBase
    {
        public AbortCallbackProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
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
