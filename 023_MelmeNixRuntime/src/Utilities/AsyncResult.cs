using System;
using System.Threading;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// An <see cref="IAsyncResult"/> that the worker completes with <see cref="SetComplete"/>; the callback runs then.
    /// </summary>
    public class AsyncResult : IAsyncResult, IDisposable
    {
        private readonly AsyncCallback callback;
        private readonly ManualResetEvent waitHandle = new ManualResetEvent(false);
        private volatile bool isCompleted;
        private Exception forwardedException;

        public AsyncResult(AsyncCallback callback, object asyncState)
        {
            this.callback = callback;
            AsyncState = asyncState;
        }

        public object AsyncState { get; private set; }

        public WaitHandle AsyncWaitHandle
        {
            get { return waitHandle; }
        }

        public bool CompletedSynchronously
        {
            get { return false; }
        }

        public bool IsCompleted
        {
            get { return isCompleted; }
        }

        public void SetComplete()
        {
            isCompleted = true;
            waitHandle.Set();
            if (callback != null)
            {
                callback(this);
            }
        }

        /// <summary>Completes the result with an error that <see cref="ThrowForwardedException"/> throws to the caller of End.</summary>
        public void ForwardException(Exception exception)
        {
            forwardedException = exception;
            SetComplete();
        }

        public void ThrowForwardedException()
        {
            if (forwardedException != null)
            {
                throw forwardedException;
            }
        }

        /// <summary>A result that is completed at once with the given error.</summary>
        public static AsyncResult FailWithException(AsyncCallback callback, object asyncState, Exception exception)
        {
            var result = new AsyncResult(callback, asyncState);
            result.ForwardException(exception);
            return result;
        }

        public void Dispose()
        {
            waitHandle.Close();
        }
    }
}
