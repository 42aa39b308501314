/*
 * Runs asynchronous callback jobs in two stages: callers enqueue a job with AddJob, and one
 * long-lived dispatch thread started by Start dequeues each job, gives it a numeric id and
 * launches it on its own background thread. A job reports completion through SetCallbackComplete
 * with that id, which completes the AsyncResult handed back to the caller. The caller then passes
 * that AsyncResult to GetResult, which blocks until completion, drops the job from both
 * bookkeeping tables, and returns and cleans up its result. One lock guards all shared state. A
 * job counts as running for its owning DTM from AddJob until GetResult.
 */
namespace MelmeNix.DtmRuntime.Actions {
    using MelmeNix.Runtime.Properties;
    using MelmeNix.Runtime.Utilities;
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using System.Threading;
    
    public class CallbackQueue : ICallbackQueue, IDisposable {
        /// <summary>
        /// Pairs a job with the AsyncResult returned to its caller; it has no Equals override, so
        /// the hash sets in mCallbackJobsInDtm hold instances by reference.
        /// </summary>
        private sealed class QueuedCallback {
            private AsyncResult mAsyncResult;
            private IAsynchronousCallbackJob mCallbackJob;
            
            public QueuedCallback(IAsynchronousCallbackJob callbackJob, AsyncResult asyncResult) {
                this.SetResult(asyncResult);
                this.SetJob(callbackJob);
            }
            
            public AsyncResult GetAsyncResult() {
                return this.mAsyncResult;
            }
            
            private void SetResult(AsyncResult asyncResult) {
                this.mAsyncResult = asyncResult;
            }
            
            public IAsynchronousCallbackJob GetJob() {
                return this.mCallbackJob;
            }
            
            private void SetJob(IAsynchronousCallbackJob callbackJob) {
                this.mCallbackJob = callbackJob;
            }
        }
        
        /// <summary>
        /// Single lock for the input queue, both tables, the id counter and mThread.
        /// </summary>
        private readonly object _syncRoot = new object();
        
        /// <summary>
        /// Jobs already dispatched, keyed by the id the worker assigned; an entry lives from
        /// dispatch until GetResult removes it.
        /// </summary>
        private readonly Dictionary<ulong, CallbackQueue.QueuedCallback> mCallbackJobs;
        
        /// <summary>
        /// Jobs per owner DTM system tag from AddJob until GetResult; emptied sets stay in the map,
        /// so callers check Count rather than presence.
        /// </summary>
        private readonly Dictionary<Guid, HashSet<CallbackQueue.QueuedCallback>> mCallbackJobsInDtm;
        
        /// <summary>
        /// Signalled while the input queue may hold jobs; it is reset only under the lock after the
        /// queue is seen empty.
        /// </summary>
        private readonly ManualResetEvent mInputQueueEvent;
        
        private readonly Queue<CallbackQueue.QueuedCallback> mInputQueue;
        
        /// <summary>
        /// Set by Stop and left set until the next Start resets it.
        /// </summary>
        private readonly ManualResetEvent mStopEvent;
        
        /// <summary>
        /// Next dispatch id; starts at 0 and grows by one per dispatched job.
        /// </summary>
        private ulong mCurrentCallbackJobId;
        
        /// <summary>
        /// The dispatch thread, or null before Start and after Stop.
        /// </summary>
        private Thread mThread;
        
        public CallbackQueue() {
            this.mInputQueue = new Queue<CallbackQueue.QueuedCallback>();
            this.mCallbackJobsInDtm = new Dictionary<Guid, HashSet<QueuedCallback>>();
            this.mCallbackJobs = new Dictionary<ulong, QueuedCallback>();
            this.mInputQueueEvent = new ManualResetEvent(false);
            this.mStopEvent = new ManualResetEvent(false);
        }
        
        public IAsyncResult AddJob(IAsynchronousCallbackJob callbackJob, AsyncCallback asyncCallback, object asyncState) {
            lock (_syncRoot) {
                AsyncResult asyncResult = new AsyncResult(asyncCallback, asyncState);
                QueuedCallback job = new QueuedCallback(callbackJob, asyncResult);
                // Enqueue, registration and the event Set happen under one lock, so once AddJob
                // returns the worker can see the job and HasRunningCallbackJob reports it.
                this.mInputQueue.Enqueue(job);
                this.RegisterRunningCallback(job);
                this.mInputQueueEvent.Set();
                return asyncResult;
            }
        }
        
        public object GetResult(IAsyncResult asyncResult) {
            IAsyncResult localAsyncResult = asyncResult;
            // Blocks outside the lock until the job completes its AsyncResult; waiting inside it
            // would keep the worker and SetCallbackComplete from ever taking the lock.
            localAsyncResult.AsyncWaitHandle.WaitOne();
            object result;
            lock (_syncRoot) {
                // Finds the dispatched entry by AsyncResult reference with a linear scan; First
                // throws InvalidOperationException when nothing matches, for example on a second
                // GetResult for the same result.
                KeyValuePair<ulong, QueuedCallback> entry = this.mCallbackJobs.First(a => (a.Value.GetAsyncResult() == localAsyncResult));
                QueuedCallback job = entry.Value;
                this.mCallbackJobs.Remove(entry.Key);
                // Ends the job's running state for its DTM, so HasRunningCallbackJob turns false
                // once this was the owner's last job.
                this.UnregisterRunningCallback(job);
                result = job.GetJob().GetResult();
                // Cleanup runs only after the result has been taken, once per completed job.
                job.GetJob().Cleanup();
            }
            return result;
        }
        
        /// <summary>
        /// A second call while a worker thread exists does nothing. Jobs queued before Start (or
        /// while stopped) stay queued and run on the new worker thread.
        /// </summary>
        public void Start(string threadName) {
            // The whole start sequence runs under the lock, so two concurrent Start calls cannot
            // both create a thread.
            lock (_syncRoot) {
                if ((mThread != null)) {
                    return;
                }
                // Clears a stop signal left set by an earlier Stop; otherwise the new worker's
                // first WaitAny would return the stop index and the worker would exit at once.
                this.mStopEvent.Reset();
                // The input event is cleared only when nothing is waiting, which is how already
                // queued jobs reach the new worker.
                if ((this.mInputQueue.Count == 0)) {
                    this.mInputQueueEvent.Reset();
                }
                this.mThread = new Thread(this.ProcessQueuedJobs);
                this.mThread.IsBackground = true;
                this.mThread.Name = threadName;
                // The dispatch thread, and every job thread it starts, take the UI culture of the
                // thread that called Start.
                this.mThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
                this.mThread.Start();
            }
        }
        
        public void Stop() {
            Thread thread;
            lock (_syncRoot) {
                thread = this.mThread;
            }
            if ((thread == null)) {
                return;
            }
            // The worker sees this on its next wait, where it takes priority over pending input.
            this.mStopEvent.Set();
            // Joined outside the lock, because the worker takes the same lock on each pass and
            // could not finish otherwise; only the dispatch thread is awaited, and job threads
            // already launched keep running.
            thread.Join();
            lock (_syncRoot) {
                // Cleared only if mThread is still the thread that was joined.
                if ((this.mThread == thread)) {
                    this.mThread = null;
                }
            }
        }
        
        public bool HasRunningCallbackJob(Guid dtmSystemTag) {
            lock (_syncRoot) {
                HashSet<QueuedCallback> jobsInDtm;
                // True while any job added for this tag has not yet been collected by GetResult,
                // including jobs still waiting in the queue.
                return (this.mCallbackJobsInDtm.TryGetValue(dtmSystemTag, out jobsInDtm) 
                            && (jobsInDtm.Count != 0));
            }
        }
        
        private void ProcessQueuedJobs() {
            bool stopWatchTriggered = false;
            do {
                // WaitAny returns the lowest signalled index, so when stop and input are both set,
                // stop wins and queued jobs stay in the queue.
                int signalledHandle = WaitHandle.WaitAny(new WaitHandle[] {
                                this.mStopEvent, 
                                this.mInputQueueEvent});
                // Index 1 is the input event; index 0, the stop event, ends the loop.
                if ((signalledHandle == 1)) {
                    ulong currentCallbackId;
                    QueuedCallback job = null;
                    lock (_syncRoot) {
                        // Each pass dispatches at most one job; the event stays set while more
                        // remain, so the loop comes back for them.
                        if ((this.mInputQueue.Count != 0)) {
                            job = this.mInputQueue.Dequeue();
                        }
                    }
                    if ((job != null)) {
                        lock (_syncRoot) {
                            // Ids start at 0: the first dispatched job gets 0, the next 1, and so
                            // on. The entry must exist before the job thread starts, because
                            // SetCallbackComplete looks it up by this id.
                            currentCallbackId = this.mCurrentCallbackJobId++;
                            this.mCallbackJobs.Add(currentCallbackId, job);
                        }
                        // Each job runs on its own background thread, so a slow job does not hold
                        // up dispatch of later ones; the job receives SetCallbackComplete and its
                        // id for reporting completion.
                        ThreadStart executionFunction = () => job.GetJob().Execute(this.SetCallbackComplete, currentCallbackId);
                        string threadName = string.Format(CultureInfo.InvariantCulture, Resources.QueueWorkerThreadNameTemplate, currentCallbackId, job.GetJob());
                        new Thread(executionFunction) {
                                    Name = threadName, 
                                    IsBackground = true, 
                                    CurrentUICulture = Thread.CurrentThread.CurrentUICulture
                        }.Start();
                    }
                    // Reset only when the queue is empty, under the same lock AddJob uses to
                    // enqueue and Set, so a job added concurrently always leaves the event set.
                    lock (_syncRoot) {
                        if ((this.mInputQueue.Count == 0)) {
                            this.mInputQueueEvent.Reset();
                        }
                    }
                    continue;
                }
                // Reached only when the stop event was signalled.
                stopWatchTriggered = true;
            } while (!stopWatchTriggered);
        }
        
        /// <summary>
        /// Completion callback handed to each job's Execute; it looks the job up under the lock and
        /// calls SetComplete outside it.
        /// </summary>
        private void SetCallbackComplete(ulong callbackId) {
            QueuedCallback job;
            lock (_syncRoot) {
                // The dictionary indexer throws KeyNotFoundException for an unknown id.
                job = this.mCallbackJobs[callbackId];
            }
            job.GetAsyncResult().SetComplete();
        }
        
        /// <summary>
        /// Creates the tag's set on first use; a set is never removed, only emptied by
        /// UnregisterRunningCallback.
        /// </summary>
        private void RegisterRunningCallback(QueuedCallback job) {
            lock (_syncRoot) {
                Guid dtmSystemTag = job.GetJob().OwnerDtmSystemTag;
                HashSet<QueuedCallback> jobsInDtm;
                if (!this.mCallbackJobsInDtm.TryGetValue(dtmSystemTag, out jobsInDtm)) {
                    jobsInDtm = new HashSet<QueuedCallback>();
                    this.mCallbackJobsInDtm.Add(dtmSystemTag, jobsInDtm);
                }
                jobsInDtm.Add(job);
            }
        }
        
        private void UnregisterRunningCallback(QueuedCallback job) {
            lock (_syncRoot) {
                Guid dtmSystemTag = job.GetJob().OwnerDtmSystemTag;
                HashSet<QueuedCallback> jobsInDtm;
                // Throws when the owner tag was never registered through AddJob.
                if (!this.mCallbackJobsInDtm.TryGetValue(dtmSystemTag, out jobsInDtm)) {
                    throw new InvalidOperationException(Resources.AsyncCallback_JobNotRegisteredInDtm);
                }
                jobsInDtm.Remove(job);
            }
        }
        
        /// <summary>
        /// Only closes the two events; callers stop the dispatch thread first, as
        /// ChildDtmEventDispatcher does by calling Stop before Dispose.
        /// </summary>
        public void Dispose() {
            if ((this.mInputQueueEvent != null)) {
                this.mInputQueueEvent.Close();
            }
            if ((this.mStopEvent != null)) {
                this.mStopEvent.Close();
            }
        }
    }
}
