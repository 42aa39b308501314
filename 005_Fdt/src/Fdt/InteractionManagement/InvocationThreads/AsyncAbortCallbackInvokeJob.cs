/*
 * Carries an abort message to an abort callback interactor as a job that runs later. The
 * constructor only stores both values. The signal is sent only when DoExecute runs, so the caller
 * that executes the job decides when, and on which thread, it happens.
 */
using Fdt.Communication;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.InvocationThreads
{
    internal class AsyncAbortCallbackInvokeJob : IInvokeJob
    {
        public AsyncAbortCallbackInvokeJob(IAbortCallbackInteractor asyncCallInteractor,
            AbortMessage abortMessage)
        {
            _asyncCallInteractor = asyncCallInteractor;
            _abortMessage = abortMessage;
        }


        #region IInvokeJob Members

        public void DoExecute()
        {
            // Passes the stored abort message unchanged to SignalAsyncAbort.
            _asyncCallInteractor.SignalAsyncAbort(_abortMessage);
        }
        #endregion

        #region Fields

        private readonly IAbortCallbackInteractor _asyncCallInteractor;
        private readonly AbortMessage _abortMessage;

        #endregion

    }

    // ReSharper restore UnusedType.Global
}
