namespace MelmeNix.Runtime
{
   /// <summary>
   /// Indicates the result state of an asynchronous operation.
   /// </summary>
   public enum AsyncResultState
   {
      /// <summary>
      /// Asynchronous operation has successfully been finished.
      /// </summary>
      Succeed,
              
      /// <summary>
      /// Asynchronous operation failed.
      /// </summary>
      Failed,
           
      /// <summary>
      /// Asynchronous operation has been canceled.
      /// </summary>
      Canceled
   }
}
