namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMUiFunctionStarted.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="invokeId">Specifies the identifier of the UI function invocation.</param>
   public delegate void DTMUiFunctionStartedEventHandler(object sender, string dtmId, string invokeId);
}
