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
        goingOffline,

        // The states of the FDT 1.2 runtime's DTM state machine, in the order it steps through them.
        Uninitialized,
        Started,
        Initializing,
        InitializingData,
        Initialized,
        Configuring,
        Configured,
        PreparedForDelete,
        Prepared,
        PreparedForOffline,
        Online,
        OnlineBusy,
        OnlineStateError,
        external_dtm_stateUndefined,

        // The same values under the other names the FDT 1.2 runtime's files use.
        DTM_SM_SYS_UNINITIALIZED = Uninitialized,
        external_dtm_stateNotInitialized = Uninitialized,
        CreateNewDtm = Uninitialized,
        CreatedAndConnecting = Started,
        Init = Initialized,
        external_dtm_stateSuspended = Initialized,
        external_dtm_stateOffline = Configured,
        external_dtm_stateAvailable = PreparedForOffline,
        CommDown = PreparedForOffline,
        Engineering = PreparedForOffline,
        Process = Online
    }
    public interface IDTMStatemachineManipulator
    {
        void ManipulateStateTo(DTMStateMachineEnum state);
    }
}
