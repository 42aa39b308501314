/*
 * Base for proxies that turn a remote callback object into a local delegate: subclasses implement
 * CreateDelegate with a method that calls one of the helpers here. Each helper sends an
 * InvokeCallback method reference with no method name to the remote object. Only the one-argument
 * form wraps its argument through the managed object table and records the argument's
 * assembly-qualified type name.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal abstract class CallbackProxyBase : RemoteProxyBase
    {
        public abstract Delegate CreateDelegate();

        protected CallbackProxyBase(ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        protected void InvokeCallbackVoid<TArg>(TArg arg)
        {
            var arguments = new[]
            {
                ManagedObjectTable.WrapArgument(arg),
            };

            // The type list comes from TArg, not from the runtime type of arg, so a derived object
            // is described by its declared type.
            var methodReference = new MethodReference(MethodType.InvokeCallback, null,
                new[] { typeof(TArg).AssemblyQualifiedName });

            RemoteInvocation.InvokeMethod(ObjectReference, methodReference, arguments);
        }

        protected void InvokeCallbackVoid()
        {
            var methodReference = new MethodReference(MethodType.InvokeCallback, null, null);

            RemoteInvocation.InvokeMethod(ObjectReference, methodReference, null);
        }

        protected TResult InvokeCallback<TResult>()
        {
            var methodReference = new MethodReference(MethodType.InvokeCallback, null, null);

            var invokeResult = RemoteInvocation.InvokeMethod(ObjectReference, methodReference, null);
            return ProcessReturnValue<TResult>(invokeResult.ReturnValue);
        }
    }
}
