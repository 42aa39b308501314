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
      invalid
   }
}
