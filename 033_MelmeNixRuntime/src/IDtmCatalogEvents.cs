namespace MelmeNix.Runtime
{
    /// <summary>
    /// Events of the DTMCatalog.
    /// </summary>
    public interface IDtmCatalogEvents
    {
        /// <summary>
        /// Occurs when disposing the DtmCatalog.
        /// </summary>
        event DisposedEventHandler Disposed;
        /// <summary>
        /// Occurs before Updating the DtmCatalog.
        /// </summary>
        event DTMCatalogBeforeUpdatedEventHandler BeforeUpdated;
        /// <summary>
        /// Occurs when Updating the DtmCatalog.
        /// </summary>
        event DTMCatalogUpdatedEventHandler Updated;
        /// <summary>
        /// Occurs when changed the DtmCatalog.
        /// </summary>
        event DTMCatalogChangedEventHandler Changed;
        /// <summary>
        /// Occurs when making Progress of the DtmCatalog.
        /// </summary>
        event ProgressEventHandler Progress;
        /// <summary>
        /// Occurs when a new DTM is found.
        /// </summary>
        event DTMCatalogFoundDtmEventHandler FoundDtm;
        /// <summary>
        /// Occurs when a new DTM is created.
        /// </summary>
        event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated;
        /// <summary>
        /// Occurs when a new DTM is loaded.
        /// </summary>
        event DTMCatalogFoundDtmLoadedEventHandler FoundDtmLoaded;
        /// <summary>
        /// Occurs when a DTM raises an error event.
        /// </summary>
        event DTMErrorEventHandler DtmError;
    }
}
