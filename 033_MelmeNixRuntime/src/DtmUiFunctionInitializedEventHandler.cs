using Fdt.Dtm.Gui;

namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DtmUiFunctionInitialized.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="args">Nominates the arguments of the event.</param>
   /// <remarks>Host calls this method when he is ready to perform a Ui function initialization. The method provides an additional parameter to enables host to
   /// to provide a newly created window object. After finishing its work DTM has to call the UiFunctionCallback().
   /// </remarks>
   public delegate void DtmUiFunctionInitializedEventHandler(object sender, DtmUiFunctionInitializedEventArgs args);
}
