namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents a method that handles the event DTMCatalogBeforeUpdated.
    /// </summary>
    /// <param name="sender">Sender of the event.</param>
    /// <param name="args">Event arguments.</param>
    public delegate void DTMCatalogBeforeUpdatedEventHandler(object sender, FoundDtmDeviceTypesEventArgs args);
}
