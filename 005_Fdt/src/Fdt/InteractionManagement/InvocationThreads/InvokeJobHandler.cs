/*
 * Runs queued callback and event jobs one at a time on a single background worker thread, which is
 * created on demand and retires itself after idling. Each Add method enqueues a job under the
 * queue lock and then calls StartHandleJobs, which either signals the living worker or starts a
 * new one. Users hold the handler through a reference count. When the count reaches zero, the loop
 * is stopped, the handler is unregistered from the watchdog and, with autoDispose, disposed on a
 * thread-pool thread. The watchdog polls IsWorkerThreadBlocked to detect a job stuck waiting.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Communication;
using Fdt.InteractionManagement.Logging.Loggers;

namespace Fdt.InteractionManagement.InvocationThreads
{
    internal class InvokeJobHandler : IInvokeJobHandler, IDisposable
    {
        /// <summary>
        /// Milliseconds the idle worker waits on _jobArrivedEvent before it tries to retire: 5000
        /// ms, that is 5 s.
        /// </summary>
        private const Int32 JobArriveTimeOut = 5000;

        // the threshold (ms) when a job is considered to block the worker thread
        private const Int32 ThreadBlockedThresholdMs = 250;

        /// <summary>
        /// 250 ms times 10,000 ticks per millisecond gives 2,500,000 ticks, compared against
        /// differences of DateTime.UtcNow.Ticks.
        /// </summary>
        private const Int64 ThreadBlockedThresholdTicks = ThreadBlockedThresholdMs * TimeSpan.TicksPerMillisecond;

        private const Int64 TicksPerMillisecond = 10000;
        private readonly InvokeJobHandlerWatchdog _watchdog;

        private readonly Queue<IInvokeJob> _jobQueue;
        /// <summary>
        /// When true, reaching a zero reference count also queues Dispose on the thread pool.
        /// </summary>
        private readonly Boolean _autoDispose;
        /// <summary>
        /// Manual-reset, so it stays signalled until the worker resets it on finding the queue
        /// empty; a Set from a producer after that reset is not lost before the worker's wait.
        /// Dispose sets it to null, after which StartHandleJobs does nothing.
        /// </summary>
        private ManualResetEvent _jobArrivedEvent;
        private Thread _thread;
        /// <summary>
        /// Cleared to make the worker loop leave after its current iteration.
        /// </summary>
        private Boolean _running;
        /// <summary>
        /// True while a worker thread exists; it is changed only under _aliveLock together with
        /// _thread, so StartHandleJobs does not start a second worker while one lives.
        /// </summary>
        private Boolean _alive;
        private readonly Object _referenceCounterLock;
        private Int32 _referenceCounter;

        private readonly Object _aliveLock;

        /// <summary>
        /// True only while a job's DoExecute runs on the worker; it is read by
        /// IsWorkerThreadBlocked on the watchdog's thread.
        /// </summary>
        private Boolean _executingJob;

        // Saves whether the thread was waiting at the last check
        private Boolean _isWaitingInLastCheck;
        /// <summary>
        /// UtcNow tick at which the worker was first seen waiting during the current job.
        /// </summary>
        private Int64 _lastWaitingTick;


        /// <summary>
        /// Starts with zero references and no thread; the watchdog registration made here is undone
        /// when the count reaches zero.
        /// </summary>
        public InvokeJobHandler(InvokeJobHandlerWatchdog watchdog, Boolean autoDispose)
        {
            _watchdog = watchdog;
            _autoDispose = autoDispose;
            _referenceCounterLock = new Object();
            _jobQueue = new Queue<IInvokeJob>();
            _running = true;
            _alive = false;
            _aliveLock = new Object();
            _executingJob = false;
            _referenceCounter = 0;

            _jobArrivedEvent = new ManualResetEvent(false);

            _watchdog.RegisterJobHandler(this);
        }

        /// <summary>
        /// Reports blocked only on a second or later consecutive check that finds the worker in
        /// WaitSleepJoin during the same job. Example: checks at t=0 ms and t=300 ms that both see
        /// it waiting give 300 ms &gt; 250 ms, so true. The first check only records the start
        /// tick.
        /// </summary>
        internal bool IsWorkerThreadBlocked
        {
            get
            {
                // if no job is at work, we do not have to check the thread state
                if (!_executingJob)
                {
                    _isWaitingInLastCheck = false;
                    return false;
                }

                // Bit test because ThreadState is a flags value that can combine WaitSleepJoin
                // with others such as Background.
                Boolean currentlyWaiting =
                    (_thread.ThreadState & System.Threading.ThreadState.WaitSleepJoin) != 0;

                // if not waiting, save the check state
                if (!currentlyWaiting)
                {
                    _isWaitingInLastCheck = false;
                    return false;
                }

                // get current time in ticks
                Int64 currentTick = DateTime.UtcNow.Ticks;
                if (!_isWaitingInLastCheck)
                {
                    _lastWaitingTick = currentTick;
                    _isWaitingInLastCheck = true;
                    return false;
                }

                // measure the amount of time, that the thread has been sleeping
                // when this time is longer than the SlowJobThreshold, then we 
                // consider the thread to be blocked
                return (currentTick - _lastWaitingTick) > ThreadBlockedThresholdTicks;
            }
        }


        public void AddEventRaiseJob(IEventLogger eventLogger, Delegate[] invocationList, params Object[] objects)
        {
            EventRaiseJob eventRaiseJob;

            // Enqueueing under the same lock the worker uses to dequeue and reset the event keeps
            // the queue and the event state consistent.
            lock (_jobQueue)
            {
                eventRaiseJob = new EventRaiseJob(eventLogger, invocationList, objects);
                _jobQueue.Enqueue(eventRaiseJob);
            }

            // Called after the queue lock is released; StartHandleJobs takes only _aliveLock.
            StartHandleJobs();
        }

        public void AddAsyncCallbackJob(IAsyncCallInteractor asyncCallInteractor)
        {
            AsyncCallbackInvokeJob asyncCallbackInvokeJob;

            lock (_jobQueue)
            {
                asyncCallbackInvokeJob = new AsyncCallbackInvokeJob(asyncCallInteractor);
                _jobQueue.Enqueue(asyncCallbackInvokeJob);
            }

            StartHandleJobs();
        }

        public void AddAsyncProgressJob(IAsyncCallInteractor asyncCallInteractor, ProgressInfo progressInfo)
        {
            AsyncProgressCallbackInvokeJob asyncProgressCallbackInvokeJob;

            lock (_jobQueue)
            {
                asyncProgressCallbackInvokeJob = new AsyncProgressCallbackInvokeJob(asyncCallInteractor, progressInfo);
                _jobQueue.Enqueue(asyncProgressCallbackInvokeJob);
            }

            StartHandleJobs();
        }

        public void AddAsyncProgressJob<T>(IAsyncCallInteractor asyncCallInteractor, ProgressInfo<T> progressInfo)
        {
            AsyncProgressCallbackInvokeJob<T> asyncProgressCallbackInvokeJob;

            lock (_jobQueue)
            {
                asyncProgressCallbackInvokeJob = new AsyncProgressCallbackInvokeJob<T>(asyncCallInteractor, progressInfo);
                _jobQueue.Enqueue(asyncProgressCallbackInvokeJob);
            }

            StartHandleJobs();
        }

        public void AddAsyncAbortJob(IAbortCallbackInteractor abortCallbackInteractor, AbortMessage abortMessage)
        {
            AsyncAbortCallbackInvokeJob asyncAbortCallbackInvokeJob;

            lock (_jobQueue)
            {
                asyncAbortCallbackInvokeJob = new AsyncAbortCallbackInvokeJob(abortCallbackInteractor, abortMessage);
                _jobQueue.Enqueue(asyncAbortCallbackInvokeJob);
            }

            StartHandleJobs();
        }

        public void AddAsyncSubscriptionJob(ISubscriptionCallbackInteractor subscriptionCallbackInteractor, TransactionResponse transcationInfo)
        {
            AsyncSubscriptionCallbackInvokeJob asyncSubscriptionCallbackInvokeJob;

            lock (_jobQueue)
            {
                asyncSubscriptionCallbackInvokeJob = new AsyncSubscriptionCallbackInvokeJob(subscriptionCallbackInteractor, transcationInfo);
                _jobQueue.Enqueue(asyncSubscriptionCallbackInvokeJob);
            }

            StartHandleJobs();
        }

        public void DecrementReferenceCounter()
        {
            Int32 remainingReferences;
            WaitCallback autoDisposeCallback = null;

            if (_referenceCounter <= 0)
            {
                throw new InvalidOperationException(InteractionManagerResource.InvalidOperationExceptionReferenceCounterIsAlready0);
            }

            lock (_referenceCounterLock)
            {
                _referenceCounter--;
                remainingReferences = _referenceCounter;
            }

            // Only the call that brings the count to zero shuts down: the loop flag is cleared and
            // the event set, so a worker waiting on it wakes and leaves the loop.
            if (remainingReferences == 0)
            {
                _running = false;
                _jobArrivedEvent.Set();

                _watchdog.UnregisterJobHandler(this);

                if (_autoDispose)
                {
                    // Dispose could not be directly called here because there might be the situation that the invoke thread 
                    // has exited as we decreased the reference counter to zero. In this case it is not allowed to call join
                    // on the thread itself.
                    if (autoDisposeCallback == null)
                    {
                        // The callback needs to be ensured to be called once to speed up memory allocation.
                        // Change the lambda to a method if more logic is to be added.
                        autoDisposeCallback = o => this.Dispose();
                    }

                    // On the pool thread, Dispose joins the worker and closes the event.
                    ThreadPool.QueueUserWorkItem(autoDisposeCallback);
                }
            }
        }


        /// <summary>
        /// Throws while references remain, and returns early on a second call because the event is
        /// already null. It reads _thread under _aliveLock, stops the loop if still running, joins
        /// the worker, then closes and clears the event.
        /// </summary>
        public void Dispose()
        {
            lock (_referenceCounterLock)
            {
                if (_referenceCounter != 0)
                {
                    throw new InvalidOperationException("Dispose the Invoke Job Handler while reference count is not zero.");
                }
            }

            if (_jobArrivedEvent == null)
            {
                return;
            }

            Thread thread;

            lock (_aliveLock)
            {
                thread = _thread;
            }

            // Null when the worker has already retired after idling, in which case there is
            // nothing to join.
            if (thread != null)
            {
                // the invokeJobHandler should ran till the last invoke job, after all job finished, dispose the invoker
                if (_running)
                {
                    _running = false;
                    _jobArrivedEvent.Set();
                }

                // Join blocks until the loop returns, so it must not run on the worker itself;
                // this is why the auto-dispose path goes through the thread pool.
                thread.Join();
            }

            _jobArrivedEvent.Close();
            _jobArrivedEvent = null;
        }


        /// <summary>
        /// Each increment must be balanced by DecrementReferenceCounter; Dispose refuses to run
        /// until the count is back to zero.
        /// </summary>
        public void IncrementReferenceCounter()
        {
            lock (_referenceCounterLock)
            {
                _referenceCounter++;
            }
        }


        /// <summary>
        /// Returns null on an empty queue instead of throwing.
        /// </summary>
        internal IInvokeJob DequeueJob()
        {
            IInvokeJob invokeJob = null;

            lock (_jobQueue)
            {
                if (_jobQueue.Count > 0)
                {
                    invokeJob = _jobQueue.Dequeue();
                }
            }

            return invokeJob;
        }


        /// <summary>
        /// Under _aliveLock it does nothing once disposed, signals the living worker, or creates a
        /// worker if none is alive. The worker clears _alive under the same lock, so a job enqueued
        /// while it retires either keeps it running or starts a new thread.
        /// </summary>
        private void StartHandleJobs()
        {
            lock (_aliveLock)
            {
                if (_jobArrivedEvent == null)
                {
                    return;
                }

                if (_alive)
                {
                    _jobArrivedEvent.Set();
                }
                else
                {
                    // A background thread, so it does not keep the process alive.
                    _thread = new Thread(ExecuteJobLoop)
                    {
                        IsBackground = true,
                        Name = "Interaction Manager Event Invoker"
                    };
                    _thread.Start();
                    _alive = true;
                }
            }
        }


        private void ExecuteJobLoop()
        {
            while (_running)
            {
                // To handle _jobArrivedEvent.WaitOne's timeout problem
                IInvokeJob invokeJob = null;
                Boolean toCheckEventExitCondition = false;

                // Dequeue and Reset happen under the queue lock, so the event is reset only when
                // the queue is truly empty, and any later Enqueue is followed by a Set.
                lock (_jobQueue)
                {
                    if (_jobQueue.Count != 0)
                    {
                        invokeJob = _jobQueue.Dequeue();
                    }

                    if (_jobQueue.Count == 0)
                    {
                        _jobArrivedEvent.Reset();
                        toCheckEventExitCondition = true;
                    }
                }

                if (invokeJob != null)
                {
                    // The flag around DoExecute lets the watchdog ignore idle waits on
                    // _jobArrivedEvent; clearing _isWaitingInLastCheck makes the next job start a
                    // fresh blocked-time measurement.
                    _executingJob = true;
                    invokeJob.DoExecute();
                    _isWaitingInLastCheck = false;
                    _executingJob = false;

                    invokeJob = null;
                }

                // The worker waits only when the queue was found empty; with jobs left it loops
                // straight back to dequeue, and a timed-out wait leads to the retirement check
                // below.
                if (_running)
                {
                    // loop exit condition
                    if (toCheckEventExitCondition
                        && !_jobArrivedEvent.WaitOne(JobArriveTimeOut, false))
                    {
                        // see whether there is any events between checking _jobQueue.Count 
                        // and entering the Monitor.lock( _aliveLock) statement
                        lock (_aliveLock)
                        {
                            // Rechecked under _aliveLock with a zero timeout. StartHandleJobs sets
                            // the event under the same lock, so a job added after the timed-out
                            // wait is seen here and the worker stays. Otherwise _alive and _thread
                            // are cleared, and the next Add starts a new thread.
                            if (!_jobArrivedEvent.WaitOne(0, false))
                            {
                                _alive = false;
                                _thread = null;
                                break;
                            }
                        }
                    }
                }
            }
        }
    }
}
