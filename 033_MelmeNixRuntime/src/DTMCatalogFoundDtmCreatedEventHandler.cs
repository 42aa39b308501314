namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents a method that handles the event DTMCatalogFoundDtmCreated.
    /// </summary>
    /// <param name="sender">Sender of the event.</param>
    /// <param name="args">Event arguments.</param>
    public delegate void DTMCatalogFoundDtmCreatedEventHandler(object sender, FoundDtmCreatedEventArgs args);
}
