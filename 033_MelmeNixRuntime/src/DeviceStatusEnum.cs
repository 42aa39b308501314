namespace MelmeNix.Runtime
{
   /// <summary>
   /// Indicates the status of a device.
   /// </summary>
   public enum DeviceStatusEnum
   {
      /// <summary>
      /// Device status is not supported.
      /// </summary>
      notSupported,

      /// <summary>
      /// Device is ok.
      /// </summary>
      ok,

      /// <summary>
      /// Device reports a warning.
      /// </summary>
      warning,

      /// <summary>
      /// Device reports an error.
      /// </summary>
      error,

      /// <summary>
      /// Device status is invalid.
      /// </summary>
      invalid,

      // The FDT 1.2 device states (DTMDeviceStatusSchema) the runtime reads besides the ones above.
      simulated,
      notPresent,

      // The same value under the name the FDT 1.2 runtime uses.
      None = notSupported
   }
}
