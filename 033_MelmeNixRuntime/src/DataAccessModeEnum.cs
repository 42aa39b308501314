namespace MelmeNix.Runtime
{
   /// <summary>
   /// Indicates the mode in which data is accessed.
   /// </summary>
   public enum DataAccessModeEnum
   {
      /// <summary>
      /// Read access.
      /// </summary>
      read,

      /// <summary>
      /// Read and write access.
      /// </summary>
      readwrite,

      /// <summary>
      /// Exclusive access.
      /// </summary>
      exclusive,

      // The same values under the names the runtime's files use.
      ReadOnly = read,
      ReadWrite = readwrite,
      ReadPersistent = exclusive,
      dtmDataAccessModeNone = -1
   }
}
