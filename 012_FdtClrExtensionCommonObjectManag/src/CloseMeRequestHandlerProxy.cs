/*
 * Exposes a remote callback object as a local CloseMeRequestHandler: invoking the delegate from
 * CreateDelegate calls Callback, which sends an argument-free InvokeCallback request to the remote
 * object and reads no result.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Ui;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CloseMeRequestHandlerProxy : CallbackProxyBase
    {
        public CloseMeRequestHandlerProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        public override System.Delegate CreateDelegate()
        {
            return new CloseMeRequestHandler(Callback);
        }

        private void Callback()
        {
            InvokeCallbackVoid();
        }
    }
}
