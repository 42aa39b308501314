// Stand-in for the FDT 2 common components: the DTM services available to one user role.
using System;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;

namespace Fdt.Dtm
{
    public interface IDtmRoleAccess : IDisposable
    {
        IDeviceData DeviceData { get; }
        IInstanceData InstanceData { get; }
        IFunction Functions { get; }
        ICommandFunction CommandFunction { get; }
        INetworkData NetworkData { get; }
        IProcessData ProcessData { get; }
        IComparison Comparison { get; }
        IReporting Reporting { get; }
    }
}
