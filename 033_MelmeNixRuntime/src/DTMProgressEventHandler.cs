using Fdt.Runtime;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMProgress.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="progress">Specifies the current progress relative to the maximum value of the progress bar.</param>
   /// <param name="message">Specifies the message to be displayed on the progress bar.</param>
   /// <param name="show">Specifies whether the DTM's progress message has to be shown, or hidden.</param>
   public delegate void DTMProgressEventHandler(object sender, string dtmId, int progress, string message, bool show);
}
