/*
 * Base for proxies that present a remote callback as a local delegate. Each subclass returns from
 * CreateDelegate a delegate bound to its own method, and that method calls one of the helpers here
 * to send an InvokeCallback request to the referenced remote object.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal abstract class CallbackProxyBase : RemoteProxyBase
    {
        public abstract Delegate CreateDelegate();

        protected CallbackProxyBase(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        protected void InvokeCallbackVoid<TArg>(TArg arg)
        {
            var parameters = new[] { ManagedObjectTable.WrapArgument(arg) };
            // The type list comes from the static type TArg, not the runtime type of arg, and
            // holds one name for the one wrapped argument.
            var methodReference = new MethodReference(MethodType.InvokeCallback, null, new [] { typeof(TArg).AssemblyQualifiedName });

            RemoteInvocation.InvokeMethod(ObjectReference, methodReference, parameters);
        }

        protected void InvokeCallbackVoid()
        {
            var methodReference = new MethodReference(MethodType.InvokeCallback, null);

            RemoteInvocation.InvokeMethod(ObjectReference, methodReference, null);
        }

        protected TResult InvokeCallback<TResult>()
        {
            var methodReference = new MethodReference(MethodType.InvokeCallback, null);

            var invokeResult = RemoteInvocation.InvokeMethod(ObjectReference, methodReference, null);
            // The reply's ReturnValue goes through ProcessReturnValue to become TResult.
            return ProcessReturnValue<TResult>(invokeResult.ReturnValue);
        }
    }
}
