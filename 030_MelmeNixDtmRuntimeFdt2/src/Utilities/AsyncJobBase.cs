using System;
using System.Threading;

namespace MelmeNix.Runtime.Utilities.AsyncCall
{
    /// <summary>
    /// An asynchronous job: started on a worker thread, it signals its end and calls the caller's callback.
    /// </summary>
    internal abstract class AsyncJobBase : IAsyncResult
    {
        private readonly AsyncCallback _callback;
        private readonly ManualResetEvent _finished = new ManualResetEvent(false);
        private Exception _exception;

        protected AsyncJobBase(AsyncCallback callback, object asyncState)
        {
            _callback = callback;
            AsyncState = asyncState;
        }

        public object AsyncState { get; private set; }

        public WaitHandle AsyncWaitHandle => _finished;

        public bool CompletedSynchronously => false;

        public bool IsCompleted { get; private set; }

        /// <summary>Starts the job on a thread pool thread.</summary>
        public void StartJob()
        {
            ThreadPool.QueueUserWorkItem(_ => Run());
        }

        /// <summary>
        /// Waits for the end of the job; with <paramref name="rethrow"/> an exception of the job is thrown again here.
        /// </summary>
        public void EndJob(bool rethrow)
        {
            _finished.WaitOne();
            if (rethrow && _exception != null)
            {
                throw _exception;
            }
        }

        protected abstract void Execute();

        private void Run()
        {
            try
            {
                Execute();
            }
            catch (Exception exception)
            {
                _exception = exception;
            }
            finally
            {
                IsCompleted = true;
                _finished.Set();
                _callback?.Invoke(this);
            }
        }
    }
}
