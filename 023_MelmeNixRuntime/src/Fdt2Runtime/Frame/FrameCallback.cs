/*
 * Supplies the IFrame services that a DTM reaches through the frame. UI, topology, trace and audit
 * trail objects are created on first access and then reused, each receiving this object. Process
 * image validation and physical topology return null, and the FDT version reported is 2.1.
 */
using System;
using Fdt.Datatypes;
using Fdt.Frame;
using Fdt.Frame.Ui;
using Fdt.Transformers;
using MelmeNix.DtmRuntime.Fdt2.Frame.Topology;
using MelmeNix.DtmRuntime.Fdt2.Frame.Ui;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using ITopology = Fdt.Frame.ITopology;
using IFdt2Environment = MelmeNix.Runtime.Callbacks.IEnvironment;

namespace MelmeNix.DtmRuntime.Fdt2.Frame
{
    internal class FrameCallback : BaseAspectsFdt2, IFrame
    {
        private readonly IDtmContainerEnvironmentFdt2 _containerEnvironment;

        private ITrace _traceCallback;
        private IAuditTrail _auditTrailCallback;
        private ITopology _topology;
        private IFrameUi _frameUi;

        public FrameCallback(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            // Resolved once at construction; CreateFrameUi reads the environment's GUI from it.
            _containerEnvironment = IocContainer.Resolve<IDtmContainerEnvironmentFdt2>();
        }

        IFrameUi IFrame.FrameUi
        {
            // When the environment has no GUI, CreateFrameUi returns null. Null is not cached, so
            // each later access tries again and succeeds once a GUI exists.
            get { return _frameUi ?? (_frameUi = CreateFrameUi()); }
        }

        ITopology IFrame.Topology
        {
            get { return _topology ?? (_topology = CreateFrameTopology()); }
        }

        ITrace IFrame.Trace
        {
            get
            {
                if (_traceCallback == null)
                {
                    _traceCallback = new TraceCallback(this);
                }
                return _traceCallback;
            }
        }

        IAuditTrail IFrame.AuditTrail
        {
            get
            {
                if (_auditTrailCallback == null)
                {
                    _auditTrailCallback = new AuditTrailCallback(this);
                }
                return _auditTrailCallback;
            }
        }

        IProcessImageValidation IFrame.ProcessImageValidation
        {
            get { return null; }
        }

        public IPhysicalTopology PhysicalTopology
        {
            get { return null; }
        }

        Version IFrame.FdtVersion
        {
            // FDT 2.1 converted to a System.Version for the IFrame contract.
            get { return FDTVersion.FdtVersion21.ConvertToNetVersion(); }
        }

        private IFrameUi CreateFrameUi()
        {
            IEnvironmentGui environmentGui = _containerEnvironment.Environment.EnvironmentGui;
            if (environmentGui == null)
            {
                return null;
            }

            return new FrameUi(this);
        }

        private ITopology CreateFrameTopology()
        {
            return new FrameTopology(this);
        }
    }
}
