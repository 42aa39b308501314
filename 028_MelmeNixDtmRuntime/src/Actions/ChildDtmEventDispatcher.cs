/*
 * Wraps a CallbackQueue started at construction, so each child DTM event is forwarded on its own
 * thread instead of the caller's; events that arrive after Dispose are dropped.
 */
namespace MelmeNix.DtmRuntime.Actions {
    using System;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Properties;
    
    public class ChildDtmEventDispatcher : BaseAspects, IDisposable, IChildDtmEventDispatcher {
        private readonly CallbackQueue mCallbackQueue;
        
        private bool mDisposed;
        
        public ChildDtmEventDispatcher(IBaseAspects baseAspects, string ownerName) : 
                base(baseAspects) {
            this.mCallbackQueue = new CallbackQueue();
            this.mCallbackQueue.Start((Resources.EventDispatcherName + ownerName));
        }
        
        public void AddChildDtmEventJob(ChildDtmEventArguments eventArguments) {
            if (this.mDisposed) {
                return;
            }
            ChildDtmEventJob eventJob = new ChildDtmEventJob(this, eventArguments);
            // The completion callback hands the AsyncResult back to GetResult, which releases the
            // job's queue bookkeeping; the returned result is discarded.
            this.mCallbackQueue.AddJob(eventJob, (asyncResult => {
                        this.mCallbackQueue.GetResult(asyncResult);
                    }), null);
        }
        
        public bool HasRunningCallbackJob(Guid dtmSystemTag) {
            return this.mCallbackQueue.HasRunningCallbackJob(dtmSystemTag);
        }
        
        public void Dispose() {
            // The flag is set before stopping, so later AddChildDtmEventJob calls return without
            // queuing.
            this.mDisposed = true;
            this.mCallbackQueue.Stop();
            this.mCallbackQueue.Dispose();
        }
    }
}
