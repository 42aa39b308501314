using Fdt.Frame.ImportExport;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Callback for the progress of a topology import with percentage reporting.
    /// </summary>
    public interface ITopologyImportProgress2 : ITopologyImportProgress
    {
        /// <summary>
        /// Adds percentage reporting to the import; returning false stops it.
        /// </summary>
        bool ImportProgress(int percentage, DtmNode importData, IDTMListItem dtmListItem);
    }
}
