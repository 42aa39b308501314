// Stand-in FDT 2 DTM: the asynchronous result of the DTM's Begin/End operations.
using System;
using System.Threading;
using Fdt;

namespace SimDtmFdt2
{
    /// <summary>
    /// Runs an operation on a pool thread. The operation calls <see cref="Pause"/> between its
    /// steps, which stops it with the FDT error "operation cancelled" once a cancel is requested;
    /// End waits, then returns the result or rethrows the operation's error.
    /// </summary>
    public sealed class SimAsyncResult<T> : IAsyncResult
    {
        private readonly ManualResetEvent _completed = new ManualResetEvent(false);
        private readonly ManualResetEvent _cancelRequested = new ManualResetEvent(false);
        private readonly AsyncCallback _callback;
        private T _result;
        private Exception _error;
        private volatile bool _isCompleted;

        private SimAsyncResult(AsyncCallback callback, object asyncState)
        {
            _callback = callback;
            AsyncState = asyncState;
        }

        public object AsyncState { get; private set; }

        public WaitHandle AsyncWaitHandle
        {
            get { return _completed; }
        }

        public bool CompletedSynchronously
        {
            get { return false; }
        }

        public bool IsCompleted
        {
            get { return _isCompleted; }
        }

        public static SimAsyncResult<T> Start(Func<SimAsyncResult<T>, T> operation, AsyncCallback callback, object asyncState)
        {
            var asyncResult = new SimAsyncResult<T>(callback, asyncState);
            ThreadPool.QueueUserWorkItem(state => asyncResult.Run(operation));
            return asyncResult;
        }

        public static T End(IAsyncResult asyncResult)
        {
            var simAsyncResult = asyncResult as SimAsyncResult<T>;
            if (simAsyncResult == null)
            {
                throw new FdtInvalidReferenceException("The async result was not created by this object.");
            }
            simAsyncResult._completed.WaitOne();
            if (simAsyncResult._error != null)
            {
                throw simAsyncResult._error;
            }
            return simAsyncResult._result;
        }

        public static void Cancel(IAsyncResult asyncResult)
        {
            var simAsyncResult = asyncResult as SimAsyncResult<T>;
            if (simAsyncResult == null)
            {
                throw new FdtInvalidReferenceException("The async result was not created by this object.");
            }
            simAsyncResult._cancelRequested.Set();
        }

        /// <summary>
        /// Waits the given time (a step of the simulated device); throws when a cancel was requested.
        /// </summary>
        public void Pause(int milliseconds)
        {
            if (_cancelRequested.WaitOne(milliseconds))
            {
                throw new FdtOperationCancelledException("The operation was cancelled.");
            }
        }

        private void Run(Func<SimAsyncResult<T>, T> operation)
        {
            try
            {
                _result = operation(this);
            }
            catch (Exception e)
            {
                _error = e;
            }
            _isCompleted = true;
            _completed.Set();
            if (_callback != null)
            {
                _callback(this);
            }
        }
    }
}
