namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMStateChanged.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="dtmState">Specifies the new state of the DTM.</param>
   /// <param name="error">Specifies the communication error, if any.</param>
   public delegate void DTMStateChangedEventHandler(object sender, string dtmId, DTMStateEnum dtmState, CommunicationError error);
}
