/*
 * Defers the completion signal of an async call interactor into a job. Only the interactor is
 * stored, and SignalAsyncCallback is called once for each DoExecute.
 */
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.InvocationThreads
{
    /// <summary>
    ///     This job for IAsyncCallback invoke job
    /// </summary>
    internal class AsyncCallbackInvokeJob : IInvokeJob
    {
        internal AsyncCallbackInvokeJob(IAsyncCallInteractor asyncCallInteractor)
        {
            _asyncCallInteractor = asyncCallInteractor;
        }


        #region IInvokeJob Members

        public void DoExecute()
        {
            _asyncCallInteractor.SignalAsyncCallback();
        }
        #endregion

        #region Fields

        private readonly IAsyncCallInteractor _asyncCallInteractor;

        #endregion
    }
}
