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

        // FDT 2 names (the DTM's communication session); a running session is the state Online, a finished one Offline
        CommunicationSessionRunningLimited,
        CommunicationStopPending,
        CommunicationError,
        CollisionAtStart,
        CommunicationSessionRunning = Online,
        CommunicationSessionFinished = Offline
    }
}
