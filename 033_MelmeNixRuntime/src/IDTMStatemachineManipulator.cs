namespace MelmeNix.Runtime
{
    /// <summary>
    /// Values number implicitly from zero in this order, so notExisting is the default.
    /// </summary>
    public enum DTMStateMachineEnum
    {
        notExisting,
        zombie,
        destroyed,
        up,
        newCreated,
        existingCreated,
        newEnabled,
        running,
        configured,
        communicationSet,
        online,
        goingOnline,
        goingOffline
    }
    public interface IDTMStatemachineManipulator
    {
        void ManipulateStateTo(DTMStateMachineEnum state);
    }
}
