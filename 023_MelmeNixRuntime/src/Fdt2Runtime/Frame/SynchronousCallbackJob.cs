namespace MelmeNix.Runtime.Fdt2Runtime.Frame
{
    /// <summary>
    /// Base for callback work that runs on the calling thread; Execute returns whatever ExecuteImpl
    /// returns.
    /// </summary>
    internal abstract class SynchronousCallbackJob : BaseAspects
    {
        public SynchronousCallbackJob(BaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        public object Execute()
        {
            return ExecuteImpl();
        }

        protected abstract object ExecuteImpl();

        /// <summary>
        /// Nothing in this class calls Cleanup; a subclass or its user has to call it.
        /// </summary>
        protected virtual void Cleanup()
        {
        }
    }
}
