/*
 * Abstract base for synchronous jobs: Execute returns whatever the subclass's ExecuteImpl
 * produces, and Cleanup is an empty hook that subclasses may override.
 */
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Frame
{
    internal abstract class SynchronousCallbackJob : BaseAspectsFdt3
    {
        protected abstract object ExecuteImpl();

        public SynchronousCallbackJob(IBaseAspects _baseAspects)
         : base(_baseAspects)
        { }

        public object Execute()
        {
            return ExecuteImpl();
        }

        protected virtual void Cleanup()
        {
        }

    }
}
