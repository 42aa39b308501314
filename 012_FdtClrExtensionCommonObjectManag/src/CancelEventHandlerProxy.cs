/*
 * Presents a remote callback object as a local CancelEventHandler: the delegate from
 * CreateDelegate calls Callback, which invokes the remote callback with no arguments and converts
 * its return value to bool through ProcessReturnValue.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame.Ui;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CancelEventHandlerProxy : CallbackProxyBase
    {
        public CancelEventHandlerProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable,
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
