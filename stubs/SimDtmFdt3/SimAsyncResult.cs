// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;
using System.Threading;

namespace SimDtmFdt3
{
    /// <summary>
    /// An asynchronous operation of the DTM: the work runs on the thread pool, then the callback is called; End waits
    /// for it and returns its result or throws its exception.
    /// </summary>
    internal sealed class SimAsyncResult : IAsyncResult
    {
        private readonly ManualResetEvent done = new ManualResetEvent(false);
        private readonly AsyncCallback callback;
        private object result;
        private Exception error;
        private volatile bool cancelled;

        private SimAsyncResult(AsyncCallback callback, object asyncState)
        {
            this.callback = callback;
            AsyncState = asyncState;
        }

        public object AsyncState { get; }

        public WaitHandle AsyncWaitHandle => done;

        public bool CompletedSynchronously => false;

        public bool IsCompleted { get; private set; }

        public static SimAsyncResult Start(Func<SimAsyncResult, object> work, AsyncCallback callback, object asyncState)
        {
            var asyncResult = new SimAsyncResult(callback, asyncState);
            ThreadPool.QueueUserWorkItem(_ =>
            {
                try
                {
                    asyncResult.result = work(asyncResult);
                }
                catch (Exception ex)
                {
                    asyncResult.error = ex;
                }

                asyncResult.IsCompleted = true;
                asyncResult.done.Set();
                asyncResult.callback?.Invoke(asyncResult);
            });
            return asyncResult;
        }

        public static SimAsyncResult Start(Action work, AsyncCallback callback, object asyncState)
        {
            return Start(_ =>
            {
                work();
                return null;
            }, callback, asyncState);
        }

        public bool IsCancelled => cancelled;

        public void Cancel()
        {
            cancelled = true;
        }

        public static T End<T>(IAsyncResult asyncResult)
        {
            var simAsyncResult = asyncResult as SimAsyncResult ?? throw new ArgumentException("Not an operation of this DTM.", nameof(asyncResult));
            simAsyncResult.done.WaitOne();
            if (simAsyncResult.error != null)
            {
                throw simAsyncResult.error;
            }

            if (simAsyncResult.cancelled)
            {
                throw new Fdt.FdtOperationCancelledException("The operation was cancelled.");
            }

            return (T)simAsyncResult.result;
        }
    }
}
