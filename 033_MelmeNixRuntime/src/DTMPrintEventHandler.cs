namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMPrint.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="functionId">Specifies the identifier of the function to print.</param>
   public delegate void DTMPrintEventHandler(object sender, string dtmId, string functionId);
}
