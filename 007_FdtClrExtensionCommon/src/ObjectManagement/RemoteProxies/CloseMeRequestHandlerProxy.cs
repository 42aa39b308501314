/*
 * Presents a remote callback as a local CloseMeRequestHandler: CreateDelegate binds the
 * parameterless Callback, which sends an InvokeCallback request with no arguments and no type list
 * and ignores the reply.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Ui;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CloseMeRequestHandlerProxy : CallbackProxyBase
    {
        public CloseMeRequestHandlerProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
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
