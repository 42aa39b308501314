using System;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Frame
{
    /// <summary>
    /// Common base class for jobs that use the DTM process.
    /// </summary>
    internal abstract class AsynchronousDtmJob : AsynchronousCallbackJob
    {
        private readonly ReferenceHolder _dtmHolder;

        protected AsynchronousDtmJob(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            // The cast throws InvalidCastException when the registered container is not a
            // IDtmContainerFdt2; the null check only covers a missing registration.
            OwnerDtm = (IDtmContainerFdt2)IocContainer.Resolve<IDtmContainer>();
            if (OwnerDtm == null)
            {
                throw new InvalidOperationException(string.Format("{0} should be instantiated with a {1} who registered {2}.", nameof(AsynchronousDtmJob), nameof(IBaseAspects), nameof(IDtmContainer)));
            }

            OwnerDtmSystemTag = OwnerDtm.SystemTag;
            // Holds a task reference on the owning driver until cleanup, which keeps the driver
            // from being released while the job runs.
            _dtmHolder = new ReferenceHolder(OwnerDtm.TaskReferences, this, GetType().Name);

            IDtmContainerEnvironmentFdt2 containerEnvironment = IocContainer.Resolve<IDtmContainerEnvironmentFdt2>();
            FrameProject = containerEnvironment.FrameProject;
        }

        public IDtmContainerFdt2 OwnerDtm { get; private set; }

        protected IDtmRuntimeProject FrameProject { get; private set; }

        protected override void CleanupImpl()
        {
            // References are cleared before the holder is released; the holder itself is disposed
            // last.
            OwnerDtm = null;
            FrameProject = null;
            _dtmHolder.Dispose();
        }
    }
}
