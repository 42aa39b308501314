// Stand-in for the FDT 2 common components: the frame services a DTM uses.
using System;
using Fdt.Frame.Ui;

namespace Fdt.Frame
{
    public interface IFrame
    {
        IFrameUi FrameUi { get; }
        ITopology Topology { get; }
        ITrace Trace { get; }
        IAuditTrail AuditTrail { get; }
        IProcessImageValidation ProcessImageValidation { get; }
        IPhysicalTopology PhysicalTopology { get; }
        Version FdtVersion { get; }
    }
}
