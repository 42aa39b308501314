namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMUploadFinished.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="success">Specifies whether the upload was successful, or unsuccessful.</param>
   public delegate void DTMUploadFinishedEventHandler(object sender, string dtmId, bool success) ;
}
