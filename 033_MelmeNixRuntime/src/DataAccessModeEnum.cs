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
      dtmDataAccessModeNone = -1,

      // The FDT 1.2 runtime's further modes (single data access, cached read-write).
      SingleDataAccess = 3,
      ReadWriteCached = 4
   }
}
