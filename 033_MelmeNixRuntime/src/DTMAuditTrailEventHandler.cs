namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMAuditTrail.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="xmlLogEntry">Specifies the audit trail entry as XML.</param>
   public delegate void DTMAuditTrailEventHandler(object sender, string dtmId, string xmlLogEntry);
}
