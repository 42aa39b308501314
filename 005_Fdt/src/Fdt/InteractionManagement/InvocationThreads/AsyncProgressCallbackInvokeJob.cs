/*
 * Each job carries one progress report: it keeps an async call interactor and a progress value
 * from construction and, when executed, hands that value to the interactor's SignalAsyncProgress;
 * the generic variant keeps ProgressInfo<T> so the typed overload is used.
 */
using Fdt.Dtm;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.InvocationThreads
{
    // ReSharper disable UnusedType.Global

    /// <summary>
    /// This job for AsyncProgressCallback invoke job
    /// </summary>
    internal class AsyncProgressCallbackInvokeJob : IInvokeJob
    {
        /// <summary>
        /// Both values are only stored here; no progress is signalled until DoExecute runs.
        /// </summary>
        internal AsyncProgressCallbackInvokeJob(IAsyncCallInteractor asyncCallInteractor, ProgressInfo progressInfo)
        {
            _asyncCallInteractor = asyncCallInteractor;
            _progressInfo = progressInfo;
        }

        #region IInvokeJob Members

        /// <summary>
        /// Each execution signals the same stored progress value again, so a job run twice reports
        /// it twice.
        /// </summary>
        public void DoExecute()
        {
            _asyncCallInteractor.SignalAsyncProgress(_progressInfo);
        }

        #endregion

        #region Fields

        private readonly IAsyncCallInteractor _asyncCallInteractor;
        private readonly ProgressInfo _progressInfo;

        #endregion
    }

    /// <summary>
    /// This job for AsyncProgressCallback invoke job
    /// </summary>
    internal class AsyncProgressCallbackInvokeJob<T> : IInvokeJob
    {
        /// <summary>
        /// Same as the non-generic constructor, but the progress value keeps its type argument T.
        /// </summary>
        internal AsyncProgressCallbackInvokeJob(IAsyncCallInteractor asyncCallInteractor, ProgressInfo<T> progressInfo)
        {
            _asyncCallInteractor = asyncCallInteractor;
            _progressInfo = progressInfo;
        }

        #region IInvokeJob Members

        /// <summary>
        /// Calls the SignalAsyncProgress overload that takes ProgressInfo&lt;T&gt;.
        /// </summary>
        public void DoExecute()
        {
            _asyncCallInteractor.SignalAsyncProgress(_progressInfo);
        }
        #endregion

        #region Fields

        private readonly IAsyncCallInteractor _asyncCallInteractor;
        private readonly ProgressInfo<T> _progressInfo;

        #endregion
    }
}
