/*
 * Forwards the Begin, Cancel and End steps of command execution to the wrapped ICommandFunction.
 * The async call interactor made in BeginExecute is returned as the IAsyncResult. Cancel and End
 * later recover it through CheckAsyncResult.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Dtm.Functions;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts ICommandFunction.
    /// </summary>
    internal class CommandFunctionInteractor : Interactor<ICommandFunction>, ICommandFunction
    {
        public IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> parameters, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            // The progress, callback and state are given both to the interactor factory and to the
            // Begin method, so the interactor sees them as well as the wrapped call.
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginExecute, functionId, parameters, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        public void CancelExecute(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            // Cancel does not dispose the interactor; only EndExecute does, so a cancelled call
            // still needs its End for the interactor to be released.
            asyncCallInteractor.CancelXyz(WrappedObject.CancelExecute);
        }

        public FunctionResult EndExecute(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            FunctionResult result = asyncCallInteractor.EndXyz(WrappedObject.EndExecute);
            // The interactor is disposed only after EndXyz has returned a result. If EndXyz
            // throws, this line is not reached.
            asyncCallInteractor.Dispose();
            return result;
        }

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
