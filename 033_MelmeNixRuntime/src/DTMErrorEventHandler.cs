namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMError.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="message">Specifies the error message.</param>
   public delegate void DTMErrorEventHandler(object sender, string dtmId, string message);
}
