namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMListAdded.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that was added.</param>
   public delegate void DTMListAddedEventHandler(object sender, string dtmId);
}
