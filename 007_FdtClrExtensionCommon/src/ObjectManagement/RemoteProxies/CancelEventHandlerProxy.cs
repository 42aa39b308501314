/*
 * Presents a remote callback as a local CancelEventHandler whose bool result comes from the remote
 * side: Callback sends an argument-free InvokeCallback request and returns what ProcessReturnValue
 * yields for bool.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame.Ui;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CancelEventHandlerProxy : CallbackProxyBase
    {
        public CancelEventHandlerProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        public override System.Delegate CreateDelegate()
        {
            return new CancelEventHandler(Callback);
        }

        private bool Callback()
        {
            return InvokeCallback<bool>();
        }
    }
}
