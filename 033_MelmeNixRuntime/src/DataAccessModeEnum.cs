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
      exclusive
   }
}
