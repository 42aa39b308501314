namespace MelmeNix.Runtime.ComponentImplementation.Catalog
{
    /// <summary>State of a <see cref="DtmCatalog"/>: idle, running an update, or disposed.</summary>
    internal enum CatalogState
    {
        Idle,
        Updating,
        Disposed
    }
}
