// Stand-in for the FDT 2 common components: another DTM of the project, as a DTM sees it through the frame.
using System;
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;

namespace Fdt.Frame
{
    public interface IDtmProxy : IDisposable
    {
        Guid DtmSystemTag { get; }
        string DtmSystemGuiLabel { get; }
        TypeInfo DtmType { get; }
        IInstanceData InstanceData { get; }
        IDeviceData DeviceData { get; }
        INetworkData NetworkData { get; }
        IProcessData ProcessData { get; }
        IHardwareInformation HardwareInformation { get; }
        IComparison Comparison { get; }
        IReporting Reporting { get; }
        IPorts Ports { get; }
        IDtmMessaging DtmMessaging { get; }
        IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleId);
    }
}
