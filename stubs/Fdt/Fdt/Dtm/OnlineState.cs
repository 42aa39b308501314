// Stand-in for the FDT 2 common components: the online state of a DTM.

namespace Fdt.Dtm
{
    public enum OnlineState
    {
        Offline,
        GoingOnline,
        Online,
        GoingOffline,
        Connecting,
        Connected,
        Disconnecting,
        Disconnected,
        NoCommunication,
        Disturbed,
        Positioning,
        Stopping,

        // FDT 3 names
        DeviceTypeCheckFailed,
        ConnectionLost,

        // FDT 2 names (the DTM's communication session)
        CommunicationSessionRunning,
        CommunicationSessionRunningLimited,
        CommunicationSessionFinished,
        CommunicationStopPending,
        CommunicationError,
        CollisionAtStart
    }
}
