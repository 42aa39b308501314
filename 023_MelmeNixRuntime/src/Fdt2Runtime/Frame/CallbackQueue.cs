/*
 * Runs frame callback jobs asynchronously. AddJob queues a job and returns an IAsyncResult. A
 * single worker thread started by Start takes queued jobs one at a time and launches each on its
 * own background thread, and the job's completion marks its AsyncResult complete. GetResult waits
 * for that, drops the job's bookkeeping, fetches its result and calls its Cleanup. Jobs are also
 * tracked per owner tag from AddJob until GetResult, and one lock guards the shared collections.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using MelmeNix.Runtime.ComponentImplementation.Utilities;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame
{
    internal class CallbackQueue : ICallbackQueue, IDisposable
    {
        private readonly object _syncRoot = new object();

        /// <summary>
        /// Holds jobs from the moment the worker assigns them a cookie until GetResult reads them,
        /// so it includes jobs that are still executing.
        /// </summary>
        private readonly Dictionary<ulong, CallbackJobInfo> _finishedJobs;
        /// <summary>
        /// Jobs per owner tag from AddJob to GetResult; emptied sets stay in the map, which is why
        /// HasRunningCallbackJob also checks the count.
        /// </summary>
        private readonly Dictionary<Guid, HashSet<CallbackJobInfo>> _runningJobs;
        private readonly ManualResetEvent _jobAdded;
        private readonly Queue<CallbackJobInfo> _pendingJobQueue;
        private readonly ManualResetEvent _terminated;
        private Thread _workerThread;
        private ulong _lastCookie;

        public CallbackQueue()
        {
            _pendingJobQueue = new Queue<CallbackJobInfo>();
            _runningJobs = new Dictionary<Guid, HashSet<CallbackJobInfo>>();
            _finishedJobs = new Dictionary<ulong, CallbackJobInfo>();
            _jobAdded = new ManualResetEvent(false);
            _terminated = new ManualResetEvent(false);
        }

        public IAsyncResult AddJob(AsynchronousCallbackJob callbackJob, AsyncCallback asyncCallback, object asyncState)
        {
            lock (_syncRoot)
            {
                AsyncResult asyncResult = new AsyncResult(asyncCallback, asyncState);
                CallbackJobInfo callbackJobInfo = new CallbackJobInfo(callbackJob, asyncResult);
                _pendingJobQueue.Enqueue(callbackJobInfo);
                // The job counts as running from here on, before the worker has dispatched it;
                // this reads the job's owner tag, which must already be set.
                AddRunningJob(callbackJobInfo);

                _jobAdded.Set();

                return asyncResult;
            }
        }

        public object GetResult(IAsyncResult asyncResult)
        {
            // Blocks until the job has completed; the lookup below finds the entry the worker
            // registered under its cookie before starting the job.
            asyncResult.AsyncWaitHandle.WaitOne();

            object result;
            lock (_syncRoot)
            {
                KeyValuePair<ulong, CallbackJobInfo> finishedJob = _finishedJobs.First(job => job.Value.AsyncResult == asyncResult);
                CallbackJobInfo finishedCallbackJobInfo = finishedJob.Value;
                _finishedJobs.Remove(finishedJob.Key);
                RemoveRunningJob(finishedCallbackJobInfo);

                // If the job failed, its exception is rethrown here, after its bookkeeping has
                // been removed and before Cleanup is reached.
                result = finishedCallbackJobInfo.Job.GetResult();
                finishedCallbackJobInfo.Job.Cleanup();
            }

            return result;
        }

        public void Start(string threadName)
        {
            lock (_syncRoot)
            {
                if (_workerThread != null && _workerThread.IsAlive)
                {
                    return;
                }

                // Jobs still pending (added before Start or while stopped) stay queued and run on
                // the new worker thread.
                _terminated.Reset();
                if (_pendingJobQueue.Count == 0)
                {
                    _jobAdded.Reset();
                }
                // The worker copies the caller's UI culture and each job thread copies the
                // worker's, so jobs run under the culture of whoever called Start.
                _workerThread = new Thread(JobExecutionLoop) { IsBackground = true, Name = threadName, CurrentUICulture = Thread.CurrentThread.CurrentUICulture };
                _workerThread.Start();
            }
        }

        /// <summary>
        /// Stops dispatching and waits for the worker loop to exit; job threads already started are
        /// not waited for, and queued jobs stay for a later Start.
        /// </summary>
        public void Stop()
        {
            _terminated.Set();
            _workerThread.Join();
        }

        public bool HasRunningCallbackJob(Guid dtmSystemTag)
        {
            lock (_syncRoot)
            {
                HashSet<CallbackJobInfo> runningCallbackJobs;
                bool get = _runningJobs.TryGetValue(dtmSystemTag, out runningCallbackJobs);
                return get && runningCallbackJobs.Count != 0;
            }
        }

        private void JobExecutionLoop()
        {
            bool exitRequested = false;
            do
            {
                // WaitAny returns the lowest signaled index, so a termination request wins even
                // while jobs are still queued.
                int signaledIndex = WaitHandle.WaitAny(new WaitHandle[] { _terminated, _jobAdded });
                if (signaledIndex == 1)
                {
                    CallbackJobInfo callbackJobInfo = null;
                    lock (_syncRoot)
                    {
                        if (_pendingJobQueue.Count != 0)
                        {
                            callbackJobInfo = _pendingJobQueue.Dequeue();
                        }
                    }

                    if (callbackJobInfo != null)
                    {
                        ulong cookie;
                        lock (_syncRoot)
                        {
                            // Post-increment: the first job dispatched gets cookie 0, the next 1,
                            // and so on. The entry is added before the thread starts so OnJobDone
                            // can find it.
                            cookie = _lastCookie++;
                            _finishedJobs.Add(cookie, callbackJobInfo);
                        }

                        // Each job gets a fresh background thread, so jobs can run concurrently
                        // and the worker goes straight back to waiting.
                        ThreadStart jobExecution = () => callbackJobInfo.Job.Execute(OnJobDone, cookie);
                        string jobThreadName = string.Format(CultureInfo.InvariantCulture, "Frame callback job #{0} - {1}", cookie, callbackJobInfo.Job);
                        Thread thread = new Thread(jobExecution) { Name = jobThreadName, IsBackground = true, CurrentUICulture = Thread.CurrentThread.CurrentUICulture };

                        thread.Start();
                    }

                    lock (_syncRoot)
                    {
                        // Example: with three jobs queued the event stays set, and the loop takes
                        // one job per pass for three passes before it blocks again.
                        if (_pendingJobQueue.Count == 0)
                        {
                            _jobAdded.Reset();
                        }
                    }
                }
                else
                {
                    exitRequested = true;
                }

            } while (!exitRequested);
        }
        
        /// <summary>
        /// Runs on the job's thread through the delegate passed to Execute; it only looks up the
        /// entry by cookie and marks its AsyncResult complete.
        /// </summary>
        private void OnJobDone(ulong cookie)
        {
            CallbackJobInfo callbackJobInfo;

            lock (_syncRoot)
            {
                callbackJobInfo = _finishedJobs[cookie];
            }

            callbackJobInfo.AsyncResult.SetComplete();
        }

        private class CallbackJobInfo
        {
            public CallbackJobInfo(AsynchronousCallbackJob job, AsyncResult asyncResult)
            {
                AsyncResult = asyncResult;
                Job = job;
            }

            public AsyncResult AsyncResult { get; private set; }

            public AsynchronousCallbackJob Job { get; private set; }
        }

        private void AddRunningJob(CallbackJobInfo callbackJobInfo)
        {
            lock (_syncRoot)
            {
                HashSet<CallbackJobInfo> runningCallbackJobs;
                Guid ownerDtmSystemTag = callbackJobInfo.Job.OwnerDtmSystemTag;
                if (!_runningJobs.TryGetValue(ownerDtmSystemTag, out runningCallbackJobs))
                {
                    runningCallbackJobs = new HashSet<CallbackJobInfo>();
                    _runningJobs.Add(ownerDtmSystemTag, runningCallbackJobs);
                }

                runningCallbackJobs.Add(callbackJobInfo);
            }
        }

        private void RemoveRunningJob(CallbackJobInfo callbackJobInfo)
        {
            lock (_syncRoot)
            {
                HashSet<CallbackJobInfo> runningCallbackJobs;
                Guid ownerDtmSystemTag = callbackJobInfo.Job.OwnerDtmSystemTag;
                if (!_runningJobs.TryGetValue(ownerDtmSystemTag, out runningCallbackJobs))
                {
                    throw new InvalidOperationException("Missing target running job.");
                }

                runningCallbackJobs.Remove(callbackJobInfo);
            }
        }

        /// <summary>
        /// Closes only the two wait handles; EventDispatcher calls Stop before this so the worker
        /// loop is no longer waiting on them.
        /// </summary>
        public void Dispose()
        {
            if (_jobAdded != null)
            {
                _jobAdded.Close();
            }

            if (_terminated != null)
            {
                _terminated.Close();
            }
        }
    }
}
