using System;
using Fdt;
using Fdt.Frame.ImportExport;
using Fdt.InteractionManager.Interfaces;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime
{
    public class ImportOverallArguments
    {
        public ImportOverallArguments(ITopologyImportProgress callback, bool withDtmData, int totalCount,
                                      ImportBehavior behavior = null)
        {
            // Clamped to at least 1 so the progress division never divides by zero.
            TotalCount = Math.Max(totalCount, 1);
            WithDtmData = withDtmData;
            Behavior = behavior ?? new ImportBehavior();
            Callback = callback;
        }

        /// <summary>For a topology import: imported DTMs are forced offline unless the original online state is kept.</summary>
        public bool ForceOffline { get; set; }

        public int TotalCount { get; private set; }
        public bool WithDtmData { get; set; }
        public ImportBehavior Behavior { get; set; }
        public ITopologyImportProgress Callback { get; set; }

        public int IncreaseTheImportedNodeCount()
        {
            return ++_importedCount;
        }

        public bool InvokeImportProgress(DtmNode importData, IDTMListItem dtmListItem)
        {
            // Multiplied before dividing to keep precision. Example: 3 of 8 imported gives 37.
            // Because of the clamp, progress can exceed 100 when more nodes are counted than
            // TotalCount, so it is capped below.
            var progress = (int)(((float)(_importedCount * 100)) / (float)TotalCount);
            var progressCallback = Callback as ITopologyImportProgress2;
            // A callback without ITopologyImportProgress2 gets no progress reports, and the import
            // continues.
            if (progressCallback == null) { return true; }
            return progressCallback.ImportProgress(Math.Min(progress, 100), importData, dtmListItem);
        }

        /// <summary>Tells the caller a node was imported; false asks to stop updating the caller for the rest.</summary>
        public bool InformNodeImported(DtmNode importData, ITopologyNode importedNode, IDTMListItem dtmListItem)
        {
            return Callback == null || Callback.ImportedNode(importData, importedNode, dtmListItem);
        }

        /// <summary>Tells the caller a node could not be imported; true asks to go on with the other nodes.</summary>
        public bool InformNodeImportFailure(DtmNode importData, string dtmTag, ITypeInfoProvider dtmInfo, MelmeNix.Runtime.Exceptions.RuntimeFrameException exception)
        {
            return Callback != null && Callback.ImportNodeError(importData, dtmTag, dtmInfo, exception);
        }

        private int _importedCount;
    }
}
