using Fdt.Runtime;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the events DTMScan, DTMScanState, and DTMScanCompleted.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
   /// <param name="result">Contains the current progress information.</param>
   public delegate void DTMScanResultHandler(object sender, string dtmId, IScanResult result);
}
