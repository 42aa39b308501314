/*
 * Callback passed to ITopology.Import. It is told the node count, each imported node with its DTM
 * item, each failed node with its tag, type and exception, and the end.
 */
using Fdt.Frame.ImportExport;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Callback for the progress of a topology import.
    /// </summary>
    public interface ITopologyImportProgress
    {
        bool ImportStart(int numberOfNodesToImport);
        void ImportEnd();
        bool ImportedNode(DtmNode importData, ITopologyNode importedNode, IDTMListItem dtmListItem);
        bool ImportNodeError(DtmNode importData, string dtmTag, ITypeInfoProvider dtmInfo, RuntimeFrameException occurredException);
    }
}
