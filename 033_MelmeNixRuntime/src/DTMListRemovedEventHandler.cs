namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMListRemoved.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that was removed.</param>
   public delegate void DTMListRemovedEventHandler(object sender, string dtmId);
}
