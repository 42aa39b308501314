// Stand-in for the FDT 2 common components: how a DTM goes online.
namespace Fdt.Dtm
{
    public enum ConnectMode
    {
        Normal,
        ScanOnly,

        // FDT 3 names
        Online,
        FastOnline,
        Basic,
        Simulation,
        OfflineProject,

        // FDT 2 names
        Silent,
        ExclusiveConnect,
        Automatic,

        // FDT 1.2 names
        autoconnect = Automatic,
        Offline
    }
}
