namespace MelmeNix.Runtime
{
   /// <summary>
   /// Represents a method that handles the event DTMCatalogUpdated.
   /// </summary>
   /// <param name="sender">Sender of the event.</param>
   /// <param name="resultMessage">Message that DTM wants to send to user.</param>
    public delegate void DTMCatalogUpdatedEventHandler(object sender, string resultMessage);
}
