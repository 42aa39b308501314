namespace MelmeNix.Runtime
{
   /// <summary>
   /// This enum defines the behaviour of a Child DTM after being inserted into the topology.
   /// </summary>
   public enum DTMAddActionEnum
   {
      /// <summary>
      /// After insertion, there is no execution of the DTM.
      /// The insertion, activation and parametrization of the DTM is performed exclusively by the Master DTM and the device respectively.
      /// </summary>
      silent,

      /// <summary>
      /// After insertion the Master DTM validates the data of the inserted DTM.
      /// </summary>
      validate,

      /// <summary>
      /// After insertion the host validates the DTM data and also informs the parents of the DTM.
      /// </summary>
      validateAndInformParent,

      // The same values under the names the runtime's files use.
      AddOnlyNoOptimizeAndNoPersistOrder = silent,
      AddOnlyAndPersistOrder = validate,
      AddAndBeNotifiedAndPersistOrder = validateAndInformParent
   }
}
