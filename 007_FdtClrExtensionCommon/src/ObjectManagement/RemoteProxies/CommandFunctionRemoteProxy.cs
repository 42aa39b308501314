/*
 * Maps the Begin, Cancel and End pattern of ICommandFunction onto remote calls through the base
 * class's async helpers. BeginExecute passes the function id, arguments, progress delegate,
 * completion callback and state. CancelExecute and EndExecute take the IAsyncResult that
 * BeginExecute returned, and EndExecute asks for a FunctionResult.
 */
using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Functions;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class CommandFunctionRemoteProxy : RemoteProxyBase, ICommandFunction
    {
        public CommandFunctionRemoteProxy(
            ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        IAsyncResult ICommandFunction.BeginExecute(int functionId, FdtList<FunctionArgument> parameters, ProgressCallback progress, AsyncCallback callback, object asyncState)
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
