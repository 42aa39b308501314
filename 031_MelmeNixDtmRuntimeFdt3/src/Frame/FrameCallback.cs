/*
 * Implements the FDT3 frame interface handed to DTMs. It creates its frame UI, topology, trace and
 * audit trail on first access and caches them. Process image validation and physical topology are
 * reported as null, and the FDT version comes from a runtime constant. The container environment
 * is resolved once in the constructor and decides whether a frame UI can exist.
 */
using Fdt.Frame;
using Fdt.Frame.Ui;
using MelmeNix.Runtime;
using MelmeNix.DtmRuntime.Fdt3.Frame.Ui;
using MelmeNix.DtmRuntime.Fdt3.Frame.Topology;
using ITopology = Fdt.Frame.ITopology;

namespace MelmeNix.DtmRuntime.Fdt3.Frame
{
    internal class FrameCallback : BaseAspectsFdt3, IFrame
    {
        readonly IDtmContainerEnvironmentFdt3 mContainerEnvironment;
        private ITrace mTrace;
        private IAuditTrail mAuditTrail;
        private ITopology mTopology;
        private IFrameUi mFrameUi;
        
        public FrameCallback( IBaseAspects aspects )
            : base( aspects )
        {
            mContainerEnvironment = IocContainer.Resolve<IDtmContainerEnvironmentFdt3>( true );
        }

        IFrameUi IFrame.FrameUi
        {
            // If the environment has no GUI, CreateFrameUi returns null. Nothing is cached, so the
            // check repeats on every access.
            get { return mFrameUi ?? ( mFrameUi = CreateFrameUi() ); }
        }

        ITopology IFrame.Topology
        {
            get { return mTopology ?? ( mTopology = CreateTopology() ); }
        }

        ITrace IFrame.Trace
        {
            get { return mTrace ?? ( mTrace = new TraceCallback( this ) ); }
        }

        IAuditTrail IFrame.AuditTrail
        {
            get { return mAuditTrail ?? ( mAuditTrail = new AuditTrailCallback( this ) ); }
        }

        IProcessImageValidation IFrame.ProcessImageValidation
        {
            get { return null; }
        }

        public IPhysicalTopology PhysicalTopology
        {
            get { return null; }
        }

        System.Version IFrame.FdtVersion
        {
            // Converts the runtime's version constant into a System.Version.
            get { return MelmeNix.Runtime.FDTVersion.FdtVersion21.ConvertToNetVersion(); }
        }

        private IFrameUi CreateFrameUi()
        {
            if( mContainerEnvironment.Environment.EnvironmentGui == null ) return null;
            return new FrameUi( this );
        }

        private ITopology CreateTopology()
        {
            return new FrameTopology( this );
        }
    }
}
