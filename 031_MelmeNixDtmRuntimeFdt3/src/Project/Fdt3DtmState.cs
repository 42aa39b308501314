/*
 * Enumerates the states of an FDT 3 DTM, named from Initial through Destroyed to Released.
 */
namespace MelmeNix.DtmRuntime.Fdt3
{
    public enum Fdt3DtmState
    {
        Initial,
        Created,
        Initialized,
        DataInitialized,
        AwaitTransaction,
        Running,
        CommunicationAllowed,
        Disconnecting,
        HandleNotifications,
        Destroying,
        Destroyed,
        Releasing,
        HardwareReleasing,
        Released
    }
}
