/*
 * Carries one asynchronous call on a wrapped object and serves as the IAsyncResult returned to the
 * caller. Every Begin overload runs the wrapped Begin inside Call, which logs the call. The
 * wrapped object receives the interactor's own completion, progress, abort and subscription
 * handlers together with a null state. Those handlers record the wrapped IAsyncResult and add jobs
 * to InfrastructureService.InvokeJobHandler rather than calling the caller's delegates themselves.
 * The Signal methods do the delivery: they log, mark completion and set the wait handle, then call
 * the caller's delegates with the caller's state. End and Cancel pass the stored wrapped result to
 * the wrapped End or Cancel. Dispose and SignalAsyncCallback share one lock, so the handle is
 * closed by whichever of them finds both completion and disposal set.
 */
using System;
using System.Threading;
using Fdt.Communication;
using Fdt.InteractionManagement.Logging.Loggers;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// One asynchronous call on a wrapped object; it is the IAsyncResult the caller gets back. The
    /// wrapped object receives the interactor's own callbacks, which queue the caller's callback,
    /// progress, abort and subscription callbacks on the invocation thread.
    /// </summary>
    internal class AsyncCallInteractor : InvokeInteractorBase, IAsyncCallInteractor, IAbortCallbackInteractor, ISubscriptionCallbackInteractor
    {
        private readonly IInfrastructureService _infrastructureService;
        private readonly AsyncCallback _callback;
        private readonly object _asyncState;
        /// <summary>
        /// Created unsignalled; SignalAsyncCallback sets it when completion is delivered, and it is
        /// closed only once both completion and Dispose have happened.
        /// </summary>
        private readonly ManualResetEvent _waitHandle;
        private readonly IAsyncMethodLogger _logger;
        /// <summary>
        /// Guards _wrappedAsyncResult, _isCompleted and _disposed, which the wrapped object's
        /// thread, the signalling code and Dispose all touch.
        /// </summary>
        private readonly object _wrappedAsyncResultLock;
        /// <summary>
        /// Declared as Delegate so that both ProgressCallback and ProgressCallback&lt;T&gt; fit;
        /// each SignalAsyncProgress overload casts to its own kind and does nothing when the kind
        /// does not match.
        /// </summary>
        private Delegate _progress;
        private AbortCallback _abortCallback;
        private SubscriptionCallback _subscriptionCallback;
        /// <summary>
        /// Set once, by whichever comes first: Begin returning, or HandleAsyncCallback running.
        /// </summary>
        private IAsyncResult _wrappedAsyncResult;
        private bool _isCompleted;
        private bool _disposed;

        /// <summary>
        /// The cast routes to the protected constructor, which AsyncCallInteractor&lt;T&gt; also
        /// uses with a typed progress callback.
        /// </summary>
        public AsyncCallInteractor(IInfrastructureService infrastructureService, InteractorBase caller, ProgressCallback progress, AsyncCallback callback, object asyncState)
            : this(infrastructureService, caller, (Delegate)progress, callback, asyncState)
        {
        }

        protected AsyncCallInteractor(IInfrastructureService infrastructureService, InteractorBase caller, Delegate progress, AsyncCallback callback, object asyncState)
            : base(infrastructureService, caller)
        {
            _infrastructureService = infrastructureService;
            _progress = progress;
            _callback = callback;
            _asyncState = asyncState;
            _waitHandle = new ManualResetEvent(false);
            _wrappedAsyncResultLock = new object();
            // The logger may be null, so every use below checks for null first.
            _logger = GetAsyncMethodLogger();
        }

        #region IAsyncResult

        public object AsyncState
        {
            get { return _asyncState; }
        }

        public WaitHandle AsyncWaitHandle
        {
            get { return _waitHandle; }
        }

        public bool CompletedSynchronously
        {
            // Reports false until a wrapped result has been stored.
            get { return _wrappedAsyncResult != null && _wrappedAsyncResult.CompletedSynchronously; }
        }

        public bool IsCompleted
        {
            // Becomes true only in SignalAsyncCallback, not when the wrapped object reports
            // completion, so it follows delivery to the caller.
            get { return _isCompleted; }
        }

        #endregion

        #region Begin

        public void BeginXyzA(Func<AsyncCallback, object, IAsyncResult> begin, AsyncCallback callback, object asyncState)
        {
            // The callback and asyncState parameters are ignored: the wrapped object gets
            // HandleAsyncCallback and a null state, while the caller's callback and state are the
            // ones given to the constructor.
            Begin(begin.Method.Name, () => begin(HandleAsyncCallback, null));
        }

        public void BeginXyzA<TArg1>(Func<TArg1, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, AsyncCallback callback, object asyncState)
        {
            // CheckArgument runs inside the lambda, so a failure there is thrown within Call and
            // logged; the raw arguments are passed separately for the log.
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), HandleAsyncCallback, null), arg1);
        }

        public void BeginXyzA<TArg1, TArg2>(Func<TArg1, TArg2, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, AsyncCallback callback, object asyncState)
        {
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), CheckArgument(arg2), HandleAsyncCallback, null), arg1, arg2);
        }

        public void BeginXyzA<TArg1, TArg2, TArg3>(Func<TArg1, TArg2, TArg3, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, TArg3 arg3, AsyncCallback callback, object asyncState)
        {
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), CheckArgument(arg2), CheckArgument(arg3), HandleAsyncCallback, null), arg1, arg2, arg3);
        }

        public void BeginXyzA<TArg1, TArg2, TArg3, TArg4>(Func<TArg1, TArg2, TArg3, TArg4, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, AsyncCallback callback, object asyncState)
        {
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), CheckArgument(arg2), CheckArgument(arg3), CheckArgument(arg4), HandleAsyncCallback, null), arg1, arg2, arg3, arg4);
        }

        public void BeginXyzPa(Func<ProgressCallback, AsyncCallback, object, IAsyncResult> begin, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // GetProgressCallback hands the wrapped object null when the caller gave no progress
            // callback, and HandleProgress otherwise.
            Begin(begin.Method.Name, () => begin(GetProgressCallback(progress), HandleAsyncCallback, null));
        }

        public void BeginXyzPa<TArg1>(Func<TArg1, ProgressCallback, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), GetProgressCallback(progress), HandleAsyncCallback, null), arg1);
        }

        public void BeginXyzPa<TArg1, TArg2>(Func<TArg1, TArg2, ProgressCallback, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), CheckArgument(arg2), GetProgressCallback(progress), HandleAsyncCallback, null), arg1, arg2);
        }

        public void BeginXyzPa<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6, TArg7, TArg8, TArg9, TArg10>(
            BeginMethodPa<TArg1, TArg2, TArg3, TArg4, TArg5, TArg6, TArg7, TArg8, TArg9, TArg10> begin,
            TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5, TArg6 arg6, TArg7 arg7, TArg8 arg8, TArg9 arg9, TArg10 arg10,
            ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The ten-argument form needs the named BeginMethodPa delegate in place of a Func; it
            // otherwise works like the shorter overloads.
            Begin(
                begin.Method.Name,
                () => begin(
                    CheckArgument(arg1), CheckArgument(arg2), CheckArgument(arg3), CheckArgument(arg4), CheckArgument(arg5),
                    CheckArgument(arg6), CheckArgument(arg7), CheckArgument(arg8), CheckArgument(arg9), CheckArgument(arg10),
                    GetProgressCallback(progress), HandleAsyncCallback, null),
                arg1, arg2, arg3, arg4, arg5, arg6, arg7, arg8, arg9, arg10);
        }

        public void BeginXyzPga<TArg1, TProgress>(Func<TArg1, ProgressCallback<TProgress>, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, ProgressCallback<TProgress> progress, AsyncCallback callback, object asyncState)
        {
            // Typed progress is routed through a lambda, built in the generic GetProgressCallback,
            // that queues a progress job.
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), GetProgressCallback(progress), HandleAsyncCallback, null), arg1);
        }

        public void BeginXyzPga<TArg1, TArg2, TProgress>(Func<TArg1, TArg2, ProgressCallback<TProgress>, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, TArg2 arg2, ProgressCallback<TProgress> progress, AsyncCallback callback, object asyncState)
        {
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), CheckArgument(arg2), GetProgressCallback(progress), HandleAsyncCallback, null), arg1, arg2);
        }

        public void BeginXyzPsa<TArg1>(Func<TArg1, ProgressCallback, SubscriptionCallback, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, ProgressCallback progress, SubscriptionCallback subscriptionCallback, AsyncCallback callback, object asyncState)
        {
            // The caller's delegate is stored for SignalAsyncSubscription; the wrapped object gets
            // HandleSubscription only when one was given, so a null stays null.
            _subscriptionCallback = subscriptionCallback;
            SubscriptionCallback wrappedSubscriptionCallback = subscriptionCallback != null ? HandleSubscription : (SubscriptionCallback)null;
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), GetProgressCallback(progress), wrappedSubscriptionCallback, HandleAsyncCallback, null), arg1);
        }

        public void BeginXyzAbPa<TArg1>(Func<TArg1, AbortCallback, ProgressCallback, AsyncCallback, object, IAsyncResult> begin, TArg1 arg1, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // Stored for SignalAsyncAbort; as with subscriptions, the wrapped object sees a
            // handler only when the caller supplied one.
            _abortCallback = abortCallback;
            AbortCallback wrappedAbortCallback = abortCallback != null ? HandleAbort : (AbortCallback)null;
            Begin(begin.Method.Name, () => begin(CheckArgument(arg1), wrappedAbortCallback, GetProgressCallback(progress), HandleAsyncCallback, null), arg1);
        }

        #endregion

        #region Cancel and End

        public void CancelXyz(Action<IAsyncResult> cancel)
        {
            // Both Cancel and End work on the stored wrapped result, so they rely on Begin having
            // stored it first; neither logs a result.
            Call(cancel.Method.Name, () => { cancel(_wrappedAsyncResult); return null; }, false);
        }

        public void EndXyz(Action<IAsyncResult> end)
        {
            Call(end.Method.Name, () => { end(_wrappedAsyncResult); return null; }, false);
        }

        public TResult EndXyz<TResult>(Func<IAsyncResult, TResult> end)
        {
            // CheckResult runs inside Call, so a rejected result is logged as an exception;
            // hasResult set to true makes the log record the returned value.
            return (TResult)Call(end.Method.Name, () => CheckResult(end(_wrappedAsyncResult)), true);
        }

        #endregion

        #region Signals (run on the invocation thread)

        /// <summary>
        /// Order matters here: the handle is set and IsCompleted is made true before the caller's
        /// callback runs, so a callback that checks IsCompleted or waits on AsyncWaitHandle sees
        /// completion. The callback itself runs outside the lock.
        /// </summary>
        public void SignalAsyncCallback()
        {
            if (_logger != null)
            {
                _logger.Callback("AsyncCallback", null);
            }

            lock (_wrappedAsyncResultLock)
            {
                _isCompleted = true;
                _waitHandle.Set();
            }

            if (_callback != null)
            {
                _callback(this);
            }

            lock (_wrappedAsyncResultLock)
            {
                // An End called before this callback came has left the closing of the handle to it.
                if (_disposed)
                {
                    _waitHandle.Close();
                }
            }
        }

        public void SignalAsyncProgress(ProgressInfo progressInfo)
        {
            if (_logger != null)
            {
                _logger.Callback("ProgressCallback", progressInfo);
            }

            // A typed ProgressCallback<T> fails this cast, so in that case only the generic
            // overload delivers progress.
            var progress = _progress as ProgressCallback;
            if (progress != null)
            {
                progress(progressInfo, _asyncState);
            }
        }

        public void SignalAsyncProgress<T>(ProgressInfo<T> progressInfo)
        {
            if (_logger != null)
            {
                _logger.Callback("ProgressCallback", progressInfo);
            }

            var progress = _progress as ProgressCallback<T>;
            if (progress != null)
            {
                progress(progressInfo, _asyncState);
            }
        }

        public void SignalAsyncAbort(AbortMessage abortMessage)
        {
            if (_logger != null)
            {
                _logger.Callback("AbortCallback", abortMessage);
            }

            // Nothing is delivered when the caller gave no abort callback.
            if (_abortCallback != null)
            {
                _abortCallback(abortMessage);
            }
        }

        public void SignalAsyncSubscription(TransactionResponse transactionResponse)
        {
            if (_logger != null)
            {
                _logger.Callback("SubscriptionCallback", transactionResponse);
            }

            // Delivered only when the caller passed a subscription callback to BeginXyzPsa.
            if (_subscriptionCallback != null)
            {
                _subscriptionCallback(transactionResponse);
            }
        }

        #endregion

        /// <summary>
        /// End may come before the completion has been signalled on the invocation thread; the
        /// handle is then closed once it has been.
        /// </summary>
        public void Dispose()
        {
            lock (_wrappedAsyncResultLock)
            {
                // Dispose does not cancel or end the wrapped call; it only records disposal and
                // decides whether the handle can be closed now.
                _disposed = true;
                if (_isCompleted)
                {
                    _waitHandle.Close();
                }
            }
        }

        #region Callbacks of the wrapped object (run on its thread)

        private void HandleAsyncCallback(IAsyncResult asyncResult)
        {
            lock (_wrappedAsyncResultLock)
            {
                // A wrapped object that completes inside its Begin call reports before Begin has
                // returned its result.
                if (_wrappedAsyncResult == null)
                {
                    _wrappedAsyncResult = asyncResult;
                }
            }

            // The caller's callback is not run on the wrapped object's thread; a job is queued so
            // that SignalAsyncCallback delivers it.
            _infrastructureService.InvokeJobHandler.AddAsyncCallbackJob(this);
        }

        private ProgressCallback GetProgressCallback(ProgressCallback progress)
        {
            return progress != null ? HandleProgress : (ProgressCallback)null;
        }

        private ProgressCallback<TProgress> GetProgressCallback<TProgress>(ProgressCallback<TProgress> progress)
        {
            if (progress == null)
            {
                return null;
            }

            // The asyncState from the wrapped object is dropped, because the caller receives
            // _asyncState when the progress is signalled.
            return (progressInfo, asyncState) => _infrastructureService.InvokeJobHandler.AddAsyncProgressJob(this, progressInfo);
        }

        private void HandleProgress(ProgressInfo progressInfo, object asyncState)
        {
            // As with typed progress, the wrapped object's state argument is discarded in favour
            // of the caller's.
            _infrastructureService.InvokeJobHandler.AddAsyncProgressJob(this, progressInfo);
        }

        private void HandleAbort(AbortMessage abortMessage)
        {
            _infrastructureService.InvokeJobHandler.AddAsyncAbortJob(this, abortMessage);
        }

        private void HandleSubscription(TransactionResponse transactionResponse)
        {
            _infrastructureService.InvokeJobHandler.AddAsyncSubscriptionJob(this, transactionResponse);
        }

        #endregion

        private void Begin(string methodName, Func<IAsyncResult> begin, params object[] arguments)
        {
            // If the wrapped object completes inside its own Begin, HandleAsyncCallback has
            // already stored its result, and the value returned here is not stored.
            var asyncResult = (IAsyncResult)Call(methodName, begin, false, arguments);
            lock (_wrappedAsyncResultLock)
            {
                if (_wrappedAsyncResult == null)
                {
                    _wrappedAsyncResult = asyncResult;
                }
            }
        }

        /// <summary>
        /// Call logs the method name and arguments, runs the call, and on failure reports the
        /// exception and rethrows it unchanged; on success it logs the end, with the result only
        /// when hasResult is true. When no logger exists, only the call runs.
        /// </summary>
        private object Call(string methodName, Func<object> call, bool hasResult, params object[] arguments)
        {
            if (_logger != null)
            {
                _logger.BeginMethod(methodName, arguments);
            }

            object result;
            try
            {
                result = call();
            }
            catch (Exception exception)
            {
                if (_logger != null)
                {
                    _logger.ReportException(exception);
                }
                throw;
            }

            if (_logger != null)
            {
                if (hasResult)
                {
                    _logger.EndMethod(result);
                }
                else
                {
                    _logger.EndMethod();
                }
            }

            return result;
        }
    }

    /// <summary>
    /// An asynchronous call whose progress carries typed values.
    /// </summary>
    internal class AsyncCallInteractor<T> : AsyncCallInteractor
    {
        /// <summary>
        /// Only fixes the progress callback to ProgressCallback&lt;T&gt;; every other behaviour is
        /// inherited unchanged.
        /// </summary>
        public AsyncCallInteractor(IInfrastructureService infrastructureService, InteractorBase caller, ProgressCallback<T> progress, AsyncCallback callback, object asyncState)
            : base(infrastructureService, caller, progress, callback, asyncState)
        {
        }
    }
}
