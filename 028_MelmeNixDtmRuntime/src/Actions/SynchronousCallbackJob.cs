/*
 * Base for jobs that run synchronously: Execute calls the subclass's ExecuteImpl on the caller's
 * thread and returns its value directly, with Cleanup as an optional hook.
 */
namespace MelmeNix.DtmRuntime.Actions {
    using MelmeNix.Runtime;
    
    internal abstract class SynchronousCallbackJob : BaseAspects {
        protected abstract object ExecuteImpl();
        
        protected SynchronousCallbackJob(IBaseAspects baseAspects) : 
                base(baseAspects) {
        }
        
        public object Execute() {
            return this.ExecuteImpl();
        }
        
        protected virtual void Cleanup() {
        }
    }
}
