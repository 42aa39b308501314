/*
 * Forwards ICommandFunction's Begin, Cancel and End execute calls to a remote object. BeginExecute
 * passes the function id, argument list, progress callback, completion callback and state to the
 * base helper, which returns the IAsyncResult. CancelExecute and EndExecute take that same result,
 * and EndExecute yields the FunctionResult.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Functions;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CommandFunctionRemoteProxy : RemoteProxyBase, ICommandFunction
    {
        public CommandFunctionRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        IAsyncResult ICommandFunction.BeginExecute(int functionId, Fdt.FdtList<FunctionArgument> parameters, Fdt.ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginExecute", functionId, parameters, progress, callback, asyncState);
        }

        void ICommandFunction.CancelExecute(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelExecute", asyncResult);
        }

        FunctionResult ICommandFunction.EndExecute(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FunctionResult>("EndExecute", asyncResult);
        }
    }
}
