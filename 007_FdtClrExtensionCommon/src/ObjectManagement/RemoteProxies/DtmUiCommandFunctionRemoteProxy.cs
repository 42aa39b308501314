/*
 * Adds the ICommandFunction execute cycle to a UI-function proxy. BeginExecute starts a remote
 * function by id with its argument list and returns an IAsyncResult. The caller later passes that
 * result either to CancelExecute or to EndExecute, which yields the FunctionResult.
 */
using System;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    class DtmUiCommandFunctionRemoteProxy : DtmUiFunctionRemoteProxy, IDtmUiCommandFunction
    {
        public DtmUiCommandFunctionRemoteProxy(Messages.ObjectReference objectReference, 
            IManagedObjectTable managedObjectTable, 
            IGenericInvocation remoteInvocation):base(objectReference, managedObjectTable, remoteInvocation)  
        {
        }

        #region ICommandFunction Members

        IAsyncResult ICommandFunction.BeginExecute(int functionId, 
            FdtList<FunctionArgument> parameters, ProgressCallback progress, 
            AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod("BeginExecute", functionId, parameters, progress, callback, asyncState);
        }

        /// <summary>
        /// Cancellation uses its own helper, InvokeCancelAsyncMethod, and takes the same
        /// IAsyncResult that BeginExecute returned.
        /// </summary>
        void ICommandFunction.CancelExecute(IAsyncResult asyncResult)
        {
            InvokeCancelAsyncMethod("CancelExecute", asyncResult);
        }

        FunctionResult ICommandFunction.EndExecute(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FunctionResult>("EndExecute", asyncResult);
        }

        #endregion
    }
}
