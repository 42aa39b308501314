/*
 * Callback passed to ITopology.Export. It is told the node count at start, each exported node or
 * node error together with its DTM item, and the finished export data at the end.
 */
using Fdt.Frame.ImportExport;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Callback for the progress of a topology export.
    /// </summary>
    public interface ITopologyExportProgress
    {
        bool ExportStart(int numberOfNodesToExport);
        void ExportEnd(TopologyImportExport exportData);
        bool ExportedNode(ITopologyNode topologyNode, IDTMListItem dtmListItem, DtmNode dtmExportData);
        bool ExportNodeError(ITopologyNode topologyNode, IDTMListItem dtmListItem, RuntimeFrameException occurredException);
    }
}
