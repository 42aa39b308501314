using System;
using baseAspects;
using Fdt.FrameComponent.Utilities;
using frameComponent = MelmeNix.Runtime.ComponentImplementation.Project;
using frameMessages = Fdt.Frame.Messages;
using runtimeFrame = MelmeNix.Runtime.Fdt2Runtime.Frame;
using runtimeFrameProject = MelmeNix.Runtime.Fdt2Runtime.Project;
using fdt2RuntimeInterop = MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.DtmRuntime.Fdt2.Frame
{
    /// <summary>
    /// Common base class for jobs that use the DTM process.
    /// </summary>
    internal abstract class AsynchronousDtmJob : AsynchronousCallbackJob
    {
        private readonly ReferenceHolder _dtmHolder;

        protected AsynchronousDtmJob(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // The cast throws InvalidCastException when the registered container is not a
            // Fdt2DtmContainer; the null check only covers a missing registration.
            OwnerDtm = (Fdt2DtmContainer)IocContainer.Resolve<IDtmContainer>();
            if (OwnerDtm == null)
            {
                throw new InvalidOperationException(string.Format("{0} should be instantiated with a {1} who registered {2}.", nameof(AsynchronousDtmJob), nameof(BaseAspects), nameof(IDtmContainer)));
            }

            OwnerDtmSystemTag = OwnerDtm.SystemTag;
            // Holds a task reference on the owning driver until cleanup, which keeps the driver
            // from being released while the job runs.
            _dtmHolder = new ReferenceHolder(OwnerDtm.TaskReferences, this, GetType().Name);

            IFdt2DtmContainerEnvironment containerEnvironment = IocContainer.Resolve<IFdt2DtmContainerEnvironment>();
            FrameProject = containerEnvironment.FrameProject;
        }

        public Fdt2DtmContainer OwnerDtm { get; private set; }

        protected frameComponent.FrameProject FrameProject { get; private set; }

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
