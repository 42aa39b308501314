/*
 * Base for jobs run inline: Execute returns ExecuteImpl's result on the caller's thread, with no
 * queue, cookie or exception capture.
 */
namespace MelmeNix.DtmRuntime.Fdt2.Frame
{
    internal abstract class SynchronousCallbackJob : BaseAspectsFdt2
    {
        public SynchronousCallbackJob(MelmeNix.Runtime.IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        public object Execute()
        {
            return ExecuteImpl();
        }

        protected abstract object ExecuteImpl();

        protected virtual void Cleanup()
        {
        }
    }
}
