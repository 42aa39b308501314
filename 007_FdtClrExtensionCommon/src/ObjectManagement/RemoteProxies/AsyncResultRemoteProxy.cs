/*
 * Implements IAsyncResult locally for an asynchronous operation identified by a Guid. Configure
 * attaches the caller's parameters; SetCompleted records completion, releases waiters on
 * AsyncWaitHandle and then runs the stored callback; ReportProgress forwards progress to the
 * stored progress delegate.
 */
using System;
using System.Threading;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class AsyncResultRemoteProxy : IAsyncResult
    {
        private readonly bool _completedSynchronously;
        private bool _isCompleted;
        private AsyncParameters _asyncParameters;

        public AsyncResultRemoteProxy(Guid id, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
        {
            Id = id;
            // Created unsignaled; only SetCompleted sets it, and nothing here resets it.
            AsyncWaitHandle = new ManualResetEvent(false);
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

        /// <summary>
        /// AsyncState, SetCompleted and ReportProgress all read the values stored here, so this is
        /// expected to run before any of them.
        /// </summary>
        internal void Configure(AsyncParameters asyncParameters)
        {
            _asyncParameters = asyncParameters;
        }


        internal void SetCompleted(bool isCompleted)
        {
            // The flag is written before the event is set and before the callback runs, so both
            // waiters and the callback can already observe it.
            _isCompleted = isCompleted;

            var manualResetEvent = (ManualResetEvent)AsyncWaitHandle;
            manualResetEvent.Set();

            var asyncCallback = _asyncParameters.Callback;
            if (asyncCallback != null)
            {
                asyncCallback(this);
            }
        }

        internal void ReportProgress(Fdt.ProgressInfo progressInfo)
        {
            var progress = _asyncParameters.Progress;
            if (progress != null)
            {
                // DynamicInvoke binds arguments at run time, so the stored delegate must take the
                // progress info and then the async state, or the call throws.
                progress.DynamicInvoke(progressInfo, _asyncParameters.AsyncState);
            }
        }
    }
}
