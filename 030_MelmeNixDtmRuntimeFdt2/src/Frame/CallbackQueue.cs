using System;
using System.Collections.Generic;
using System.Globalization;
using System.Threading;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt2.Frame
{
    /// <summary>
    /// CallbackQueue for FDT2Containers 
    /// </summary>
    internal class CallbackQueue : ICallbackQueue, IDisposable
    {
        /// <summary>
        /// Thread handle of the callback queues worker thread
        /// </summary>
        private Thread _callbackThreadHandle;
        /// <summary>
        /// This object is used for locking access to the queue
        /// </summary>
        private readonly object _lock = new object ();
        /// <summary>
        /// Dictionary of callback jobs that are processed asynchronously by the queues worker thread
        /// to DTM ID mapping
        /// </summary>
        private readonly Dictionary<Guid, HashSet<CallbackJobInfo>> _callbackJobsPerDtm;
        /// <summary>
        /// Dictionary of the executing callback jobs
        /// callbackId -> callback job
        /// </summary>
        private readonly Dictionary<ulong, CallbackJobInfo> _executingJobs;
        /// <summary>
        /// Event that is set in case the queue should be parsed for new callback jobs as the queue has been changed
        /// </summary>
        private readonly ManualResetEvent _newJobEvent;
        /// <summary>
        /// Queue of callback jobs that needs to be processed asynchronously by the queues worker thread
        /// </summary>
        /// <remarks>
        /// Entries of different DTMs may be mixed
        /// </remarks>
        private readonly Queue<CallbackJobInfo> _pendingCallbackJobs;
        /// <summary>
        /// Event that is set in case the queues worker thread should be finished
        /// </summary>
        private readonly ManualResetEvent _terminateEvent;
        /// <summary>
        /// Last assigned callback identifier
        /// </summary>
        private UInt64 _lastAssignedCallbackId;

        /// <summary>
        /// Public ctor
        /// </summary>
        public CallbackQueue ()
        {
            _pendingCallbackJobs = new Queue<CallbackJobInfo> ();
            _callbackJobsPerDtm = new Dictionary<Guid, HashSet<CallbackJobInfo>> ();
            _executingJobs = new Dictionary<ulong, CallbackJobInfo> ();
            _newJobEvent = new ManualResetEvent (false);
            _terminateEvent = new ManualResetEvent (false);
        }

        #region ICallbackQueue Member

        /// <inheritdoc />
        public IAsyncResult AddJob (IAsynchronousCallbackJob callbackJob,
            AsyncCallback callback,
            object state)
        {
            // All bookkeeping for a job happens under one lock, so the worker never sees a job in
            // the queue without its per-DTM mapping.
            lock (_lock)
            {
                AsyncResult callbackResult = new AsyncResult (callback,
                    state);

                CallbackJobInfo callbackJobInfo = new CallbackJobInfo (callbackJob,
                    callbackResult);

                _pendingCallbackJobs.Enqueue (callbackJobInfo);

                AddCallbackJobMapping (callbackJobInfo);
                // Setting the event wakes the worker; it stays set until the queue is drained, so
                // several jobs added before the worker runs are not lost.
                _newJobEvent.Set ();
                return callbackResult;
            }
        }

        /// <inheritdoc />
        public object GetResult (IAsyncResult iAsyncResult)
        {
            // Blocks until the job's completion delegate has called SetComplete; the lookup below
            // relies on the job already being in _executingJobs, which happens before its thread
            // starts.
            iAsyncResult.AsyncWaitHandle
                .WaitOne ();

            KeyValuePair<ulong, CallbackJobInfo> pair = default(KeyValuePair<ulong, CallbackJobInfo>);
            CallbackJobInfo callbackJobInfo = null;
            Object result = null;
            lock (_lock)
            {
                // Entries are matched by reference to the AsyncResult; First throws
                // InvalidOperationException if this result was already collected, so GetResult
                // must be called once per job.
                pair = System.Linq.Enumerable.First (_executingJobs, kvp => ReferenceEquals (kvp.Value.CallbackResult,
                    iAsyncResult));
                callbackJobInfo = pair.Value;
                _executingJobs.Remove (pair.Key);
                // Removing the mapping here, not when the job finishes running, keeps
                // HasRunningCallbackJob true until the result has been collected and the job
                // cleaned up.
                RemoveCallbackJobMapping (callbackJobInfo);
                result = callbackJobInfo.CallbackJob.GetResult ();
                callbackJobInfo.CallbackJob.Cleanup ();
            }
            return result;
        }

        /// <inheritdoc />
        public void Start (string queueName)
        {
            lock (_lock)
            {
                // A second Start while the worker runs is ignored, so the queue name of the
                // first call stays.
                if (_callbackThreadHandle != null && _callbackThreadHandle.IsAlive)
                {
                    return;
                }
                // Jobs still pending (added before Start or while stopped) stay queued and run on
                // the new worker thread.
                _terminateEvent.Reset ();
                if (_pendingCallbackJobs.Count == 0)
                {
                    _newJobEvent.Reset ();
                }
                _callbackThreadHandle = new Thread (CallbackJobThread)
                {
                    IsBackground = true, Name = queueName, CurrentUICulture = Thread.CurrentThread.CurrentUICulture
                };
                _callbackThreadHandle.Start ();
            }
        }

        /// <inheritdoc />
        public void Stop ()
        {
            // Stop assumes Start ran first; _callbackThreadHandle is null otherwise. It only ends
            // the worker loop; job threads already started keep running.
            _terminateEvent.Set ();
            _callbackThreadHandle.Join ();
        }

        /// <inheritdoc />
        public bool HasRunningCallbackJob (Guid dtmTag)
        {
            lock (_lock)
            {
                HashSet<CallbackJobInfo> callbackJobs;

                // An empty set counts as no running job, because sets are emptied but never
                // removed from the dictionary.
                if (_callbackJobsPerDtm.TryGetValue (dtmTag,
                    out callbackJobs)
                    && callbackJobs.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region methods

        /// <summary>
        /// ThreadStart function for the CallbackJobThread
        /// </summary>
        private void CallbackJobThread ()
        {
            // Despite its name, this flag becomes true to end the loop.
            Boolean runApplication = false;

            do
            {
                // Mind the array elements index of the waithandles as
                // index based access to returned value of WaitAny is done
                int waitResult = WaitHandle.WaitAny (new WaitHandle[] {_terminateEvent, _newJobEvent});
                // WaitAny returns the lowest signalled index, so a set terminate event (index 0)
                // wins over pending jobs and any remaining jobs are left unstarted.
                switch (waitResult)
                {
                default:
                    {
                        //Stop
                        runApplication = true;
                    }
                    break;
                case 1:
                    {
                        // _newJobEvent
                        CallbackJobInfo pendingCallbackJobInfo = null;
                        lock (_lock)
                        {
                            // One job is started per wake-up; the event stays set while jobs
                            // remain, so the loop goes round again at once.
                            if (_pendingCallbackJobs.Count > 0)
                            {
                                pendingCallbackJobInfo = _pendingCallbackJobs.Dequeue ();
                                if (pendingCallbackJobInfo != null)
                                {
                                    // Ids start at 0 and increase by one per job; the id is the
                                    // key the job passes back to its completion delegate.
                                    var callbackRef = _lastAssignedCallbackId++;

                                    _executingJobs.Add (callbackRef,
                                        pendingCallbackJobInfo);

                                    // Create a new thread to execute the callback method
                                    // The thread will clean itself up when it's done
                                    string threadName = string.Format (CultureInfo.InvariantCulture,
                                        "Callback func {0} for {1}",
                                        callbackRef,
                                        pendingCallbackJobInfo.CallbackJob);

                                    // The completion delegate looks the job up by id under the
                                    // lock, since _executingJobs is changed from other threads.
                                    ThreadStart callbackJobExcecutor = () => pendingCallbackJobInfo.CallbackJob.Execute (delegate (ulong callbackId)
                                    {
                                        CallbackJobInfo _callbackJobInfo;
                                        lock (_lock)
                                        {
                                            _callbackJobInfo = _executingJobs [callbackId];
                                        }
                                        _callbackJobInfo.CallbackResult.SetComplete ();
                                    },
                                        callbackRef);
                                    var callbackExecutionThread = new Thread (callbackJobExcecutor)
                                    {
                                        Name = threadName,
                                        IsBackground = true,
                                        CurrentUICulture = Thread.CurrentThread.CurrentUICulture
                                    };

                                    callbackExecutionThread.Start ();
                                }
                            }
                            // Resetting only under the lock and only on an empty queue keeps a
                            // concurrent AddJob's Set from being undone.
                            if (_pendingCallbackJobs.Count == 0)
                            {
                                _newJobEvent.Reset ();
                            }
                        }
                    }
                    break;
                }
            } while (runApplication == false);
        }

        /// <summary>
        /// Adds the specified callback job to a HashSet for the specific DTM so we can wait for any tasks running in the DTM.
        /// </summary>
        /// <param name="callbackJobInfo">The callback job information.</param>
        private void AddCallbackJobMapping (CallbackJobInfo callbackJobInfo)
        {
            // Re-entering the same lock from AddJob is allowed because Monitor locks are
            // re-entrant.
            lock (_lock)
            {
                HashSet<CallbackJobInfo> callbackJobs;
                var key = callbackJobInfo.CallbackJob.OwnerDtmSystemTag;
                if (!_callbackJobsPerDtm.TryGetValue (key,
                    out callbackJobs))
                {
                    callbackJobs = new HashSet<CallbackJobInfo> ();
                    _callbackJobsPerDtm.Add (key, callbackJobs);
                }
                callbackJobs.Add (callbackJobInfo);
            }
        }

        /// <summary>
        /// Removes the specified callback job from the HashSet for the specific DTM.
        /// </summary>
        /// <param name="callbackJobInfo">The callback job information.</param>
        /// <exception cref="InvalidOperationException">
        /// Mapping for the DTM tag is not found.
        /// </exception>
        private void RemoveCallbackJobMapping (CallbackJobInfo callbackJobInfo)
        {
            lock (_lock)
            {
                HashSet<CallbackJobInfo> callbackJobs;
                var key = callbackJobInfo.CallbackJob.OwnerDtmSystemTag;
                if (!_callbackJobsPerDtm.TryGetValue (key,
                    out callbackJobs))
                {
                    throw new InvalidOperationException ("Mapping for the DTM tag is not found.");
                }
                // The per-DTM set is kept even when it becomes empty.
                callbackJobs.Remove (callbackJobInfo);
            }
        }
        #endregion

        #region IDisposable Members

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose ()
        {
            // The events are closed without stopping the worker; Stop must be called first, as
            // EventDispatcherFdt2.Dispose does.
            if (_newJobEvent != null)
            {
                _newJobEvent.Close ();
            }
            if (_terminateEvent != null)
            {
                _terminateEvent.Close ();
            }
        }
        #endregion

        #region nested types

        /// <summary>
        /// Callback job together with its asynchronous result
        /// </summary>
        private sealed class CallbackJobInfo
        {
            /// <summary>
            /// Public ctor
            /// </summary>
            public CallbackJobInfo (IAsynchronousCallbackJob callbackJob,
                AsyncResult callbackResult)
            {
                // Both values are fixed at construction; the HashSet uses reference identity,
                // since equality is not overridden.
                CallbackResult = callbackResult;
                CallbackJob = callbackJob;
            }

            /// <summary>
            /// Asynchronous result that is completed when the job has been executed
            /// </summary>
            public AsyncResult CallbackResult { get; private set; }

            /// <summary>
            /// Job to execute
            /// </summary>
            public IAsynchronousCallbackJob CallbackJob { get; private set; }
        }
        #endregion
    }
}
