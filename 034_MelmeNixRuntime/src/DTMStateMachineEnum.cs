/*
 * Lists the DTM lifecycle states with fixed numeric values; notExisting is zero, so it is the
 * default value of an unassigned field.
 */
namespace MelmeNix.Runtime
{
    public enum DTMStateMachineEnum
    {
        notExisting = 0,
        zombie = 1,
        destroyed = 2,
        up = 3,
        newCreated = 4,
        existingCreated = 5,
        newEnabled = 6,
        running = 7,
        configured = 8,
        communicationSet = 9,
        online = 10,
        goingOnline = 11,
        goingOffline = 12
    }
}
