namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMAuditTrailStart.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   public delegate void DTMAuditTrailStartEventHandler(object sender, string dtmId);
}
