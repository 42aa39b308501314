#pragma warning disable CA2214
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Specifies whether FDT1.x DTM is export or persist mode.
    /// </summary>
    public enum ExportType
    {
         /// <summary>
        /// Export mode.
        /// </summary>
        ImportExport,
        /// <summary>
        /// Persist mode.
        /// </summary>
        Persistence
    }

    /// <summary>
    /// Specifies the state of a DTM runtime container for DTM FDT 1.1.
    /// </summary>
    internal enum DtmContainerState
    {
        /// <summary>
        /// DTM is running.
        /// </summary>
        Running,
        /// <summary>
        /// DTM is disposed.
        /// </summary>
        Disposed,
        /// <summary>
        /// DTM disposing is currently active.
        /// </summary>
        DisposeCurrentlyActive,
    }
}

namespace MelmeNix.DtmRuntime.Fdt1.Persistence
{
    /// <summary>
    /// Declaration of format types.
    /// </summary>
    internal enum DtmPersistenceFormat
    {
        /// <summary>
        /// Document persisted with IPersistStream:IPersist
        /// </summary>
        PersistStream = 1,

        /// <summary>
        /// Document persisted with IPersistPropertyBag:IPersist
        /// </summary>
        PersistPropertyBag = 2
    }
}
