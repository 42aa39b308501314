/*
 * Job base bound to the DTM container resolved from the IoC container when the job is constructed.
 * It sets the owner tag from that container, registers the job in the owner's TaskReferences
 * through a ReferenceHolder, and captures the frame project. Cleanup drops both references and
 * disposes the holder.
 */
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt3.Frame
{
    internal abstract class AsynchronousDtmJob : AsynchronousCallbackJob
    {
        private readonly ReferenceHolder mReferenceHolder;
        protected AsynchronousDtmJob(IBaseAspects aspects)
            : base(aspects)
        {
            OwnerDtm = (IDtmContainerFdt3)IocContainer.Resolve<IDtmContainer>( true );
            // Uses the protected write-once setter, since the base constructor used here leaves
            // the tag unset.
            OwnerDtmSystemTag = OwnerDtm.SystemTag;

            mReferenceHolder = new ReferenceHolder(
                OwnerDtm.TaskReferences, this, GetType().Name );

            FrameProject = IocContainer.Resolve<IDtmContainerEnvironmentFdt3>( true ).FrameProject;
        }

        public IDtmContainerFdt3 OwnerDtm { get; private set; }
        
        protected IDtmRuntimeProject FrameProject { get; private set; }

        protected override void CleanupImpl()
        {
            OwnerDtm = null;
            FrameProject = null;
            // Disposing the holder ends the registration made in the constructor.
            mReferenceHolder.Dispose();
        }
    }
}
