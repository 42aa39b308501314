namespace MelmeNix.Runtime
{
  /// <summary>
  /// Describe behavior of Frame respectively RuntimeFdt regarding construction of DTM instances.
  /// </summary>
  public enum DTMThreadingModelEnum
  {
    /// <summary>
    /// sharedThread behavior will lead to the construction of all DTM instances within the thread
    /// of the <see cref="DataProcessingManager"/>. Only the data of the various devices will be
    /// assigned to the DTMs during runtime. This behavior will be the first supported threading
    /// model of the RuntimeFrame.
    /// </summary>
    sharedThread,

    /// <summary>
    /// The behavior "dtmProcessPool" evaluates the FdtMask given back by the DTM (see also Frame Specification 3.2.2,
    /// Chapter 7.6.4).
    /// Instances of DTMs which have a FalseMask = AND_MASK_LOADED_AUTONOMOUS will be created within the own
    /// process. All the other DTMs should be used by the DataProcessingManager in a so called shared process.
    /// There should only be one shared process containing all DTMs, which needs to use the Frame
    /// (FdtMask = AND_MASK_USED_AUTONOMOUS),
    /// and to assure the threading conditions of the DTM specification, there should be an extra shared process for every
    /// not multithreading capable DTM.
    /// </summary>
    dtmProcessPool,

    /// <summary>
    /// The behavior "sharedProcess" wont evaluate the FdtMask. Instances of DTMs will always
    /// be created within the own process. There should only be one shared process containing all DTMs,
    /// which needs to use the Frame, and to assure the threading conditions of the DTM specification,
    /// there should be an extra shared process for every not multithreading capable DTM.
    /// </summary>
    sharedProcess,

    /// <summary>
    /// The behavior "processPerDtmType" will create an own process for every DTM type, that uses the Frame.
    /// (FdtMask = AND_MASK_USED_AUTONOMOUS).
    /// All the other DTM types should be used in shared processes. As a special case, if the type of the
    /// DataProcessingManager uses the Frame, it will always share the process with the instances of this type.
    /// </summary>
    processPerDtmType,

      // The same values under the names the FDT 3 runtime uses.
      Suspended = sharedThread,
      PerConnection = dtmProcessPool,
      Shared = sharedProcess,
      PerType = processPerDtmType,
      // the FDT 3 runtime's default: its shared proxy manager, with DTMs in the frame's process (Suspended)
      Default = sharedThread,

      // The same values under the names the FDT 2 runtime uses: an apartment-threaded DTM shares the frame's thread
      // (Concurrent is the FDT 2 runtime's default), Both a shared process, Free a surrogate per DTM object and a
      // multithreaded DTM one per DTM type.
      SingleThreadedApartment = sharedThread,
      Concurrent = sharedThread,
      Both = sharedProcess,
      Free = dtmProcessPool,
      MultipleThreadedApartment = processPerDtmType
  };
}
