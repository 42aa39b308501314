using Fdt.Runtime;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMDataListChanged.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
    public delegate void DTMDataListChangedEventHandler(object sender, string dtmId);
}
