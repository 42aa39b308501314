/*
 * Local IAsyncResult for a remote asynchronous call, identified by a Guid. Configure must store
 * the AsyncParameters before AsyncState, SetCompleted or ReportProgress are used, since each reads
 * them without a null check. SetCompleted records completion, signals the wait handle and then
 * runs the completion callback; ReportProgress forwards progress to the stored progress delegate.
 */
using System;
using System.Threading;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class AsyncResultRemoteProxy : IAsyncResult
    {
        // Saved callbacks for async completed/progress notifications.
        private AsyncParameters _asyncParameters;

        private bool _isCompleted;

        private readonly bool _completedSynchronously;

        public AsyncResultRemoteProxy(Guid id, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
        {
            Id = id;

            AsyncWaitHandle = new ManualResetEvent(false);
            // Always false, because completion is reported later through SetCompleted.
            _completedSynchronously = false;

            _isCompleted = false;
        }

        object IAsyncResult.AsyncState
        {
            get { return _asyncParameters.AsyncState; }
        }

        public WaitHandle AsyncWaitHandle { get; private set; }

        bool IAsyncResult.CompletedSynchronously
        {
            get { return _completedSynchronously; }
        }

        bool IAsyncResult.IsCompleted
        {
            get { return _isCompleted; }
        }

        public Guid Id { get; private set; }

        internal void Configure(AsyncParameters asyncParameters)
        {
            _asyncParameters = asyncParameters;
        }

        internal void SetCompleted(bool isCompleted)
        {
            // The handle is signalled before the callback runs, so waiters are released even if
            // the callback throws.
            _isCompleted = isCompleted;

            ((ManualResetEvent)AsyncWaitHandle).Set();

            if (_asyncParameters.Callback != null)
                _asyncParameters.Callback(this);
        }

        internal void ReportProgress(ProgressInfo progressInfo)
        {
            // The progress delegate is invoked late-bound through DynamicInvoke with the progress
            // info and the caller's async state, so its signature is only checked at call time.
            if (_asyncParameters.Progress != null)
                _asyncParameters.Progress.DynamicInvoke(progressInfo, _asyncParameters.AsyncState);
        }
    }
}
