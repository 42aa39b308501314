namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents a method that handles the event DTMCatalogChanged.
    /// </summary>
    /// <param name="sender">Sender of the event.</param>
    public delegate void DTMCatalogChangedEventHandler(object sender);
}
