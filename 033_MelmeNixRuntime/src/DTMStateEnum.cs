namespace MelmeNix.Runtime
{
   /// <summary>
   /// Indicates the state of a DTM.
   /// </summary>
   public enum DTMStateEnum
   {
      /// <summary>
      /// The DTM has been destroyed.
      /// </summary>
      destroyed,

      /// <summary>
      /// The DTM has been created.
      /// </summary>
      up,

      /// <summary>
      /// The DTM is running.
      /// </summary>
      running,

      /// <summary>
      /// The communication of the DTM has been set.
      /// </summary>
      communicationSet,

      /// <summary>
      /// The DTM is going online.
      /// </summary>
      goingOnline,

      /// <summary>
      /// The DTM is going offline.
      /// </summary>
      goingOffline,

      /// <summary>
      /// The DTM is online.
      /// </summary>
      online,

      /// <summary>
      /// The DTM is busy.
      /// </summary>
      busy,

      /// <summary>
      /// The communication of the DTM is disturbed.
      /// </summary>
      communicationDisturbed,

      // The same values under the names the runtime's files use.
      Online = online,
      Offline = running,
      Error = communicationDisturbed,

       // The same values under the names the FDT 3 runtime uses.
       NotExisting = destroyed,
       DtmUsed = destroyed,
       Created = up,
       Running = running,
       CommunicationAllowed = communicationSet,
       Disconnecting = goingOffline,
       Busy = busy,
       ConnectionLost = communicationDisturbed,
       DeviceTypeCheckFailed = communicationDisturbed,

       // The same values under the names the FDT 2 runtime uses (it compares by order: running or later).
       Configuring = running,
       NotInitialized = destroyed,
       Invalid = destroyed,
       Initialized = up,
       ImportCompleted = running,
       CommunicationStopPending = goingOffline,
       CommunicationInterrupted = communicationDisturbed,
       CommunicationError = communicationDisturbed,

       // The same values under the names the FDT 1.2 runtime uses.
       DTM_ES_UNKNOWN = destroyed,
       Undefined = destroyed,
       ProprietarySettings = destroyed,
       external_dtm_stateApplicationClosed = destroyed,
       Active = up,
       Configured = running,
       Connected = communicationSet,
       WaitConn = goingOnline,
       OnlineBusy = busy,
       OnlineStateError = communicationDisturbed
   }
}
