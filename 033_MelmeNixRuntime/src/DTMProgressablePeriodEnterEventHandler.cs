namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMProgressablePeriodEnter.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   public delegate void DTMProgressablePeriodEnterEventHandler(object sender, string dtmId);
}
