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

        public void Dispose()
        {
            waitHandle.Close();
        }
    }
}
