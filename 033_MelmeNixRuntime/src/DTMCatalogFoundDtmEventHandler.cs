namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents a method that handles the events DTMCatalogFoundDtmBusy, DTMCatalogFoundDtmCreated, DTMCatalogFoundDtmError, DTMCatalogFoundDtmProgress.
    /// </summary>
    /// <param name="sender">Sender of the event.</param>
    /// <param name="args">Event arguments.</param>
    public delegate void DTMCatalogFoundDtmEventHandler(object sender,FoundDtmEventArgs args);
}
