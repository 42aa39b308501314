namespace MelmeNix.Runtime.ComponentImplementation.Project.Internal
{
    using System;
    using System.Collections.ObjectModel;

    using Fdt.Frame.ImportExport;
    using MelmeNix.DtmRuntime;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.ExtensionMethods;
    using Utilities.Fdt3;

    /// <summary>
    /// Internal class only used by <see cref="TopologyImportExportManager"/> as argument for import.
    /// </summary>
    internal class ImportDtmNodeArguments
    {
        #region Fields

        /// <summary>
        /// Shared by every node of one import run; carries behavior, progress target and total
        /// count.
        /// </summary>
        private ImportOverallArguments overallArguments;
        private DtmNode dtmNode;
        private string parentNodeId;
        private string dtmId;
        private IDtmRuntimeDtmNode parentTopologyNode;
        private string parentChannelId;
        private string parentChannelLabel;
        private string predecessorNodeId;
        /// <summary>
        /// Rollback list for this node and its descendants; the caller may replace it with its own
        /// stack before the import starts.
        /// </summary>
        private ImportedDtmNodeStack importedNodes;

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="ImportDtmNodeArguments"/> class.
        /// </summary>
        /// <param name="overallArguments">Artguments for the complete import.</param>
        /// <param name="dtmNode">The imported node data.</param>
        /// <param name="parentNodeId">Id of the parent topology node.</param>
        /// <param name="dtmId">The dtm id for the imported data.</param>
        /// <param name="parentTopologyNode">Parent node in the topology (<c>null</c> for root nodes).</param>
        /// <param name="parentChannelId">Communication channel id on the parent node.</param>
        /// <param name="parentChannelLabel">Communication channel label on the parent node.</param>
        /// <param name="predecessorNodeId">Predecessor node id.</param>
        /// <param name="importedNodes">Collection of imported nodes for failure compensation.</param>
        public ImportDtmNodeArguments(ImportOverallArguments overallArguments, DtmNode dtmNode, string parentNodeId = null, string dtmId = null, IDtmRuntimeDtmNode parentTopologyNode = null, string parentChannelId = null, string parentChannelLabel = null, string predecessorNodeId = null, ImportedDtmNodeStack importedNodes = null)
        {
            this.OverallArguments = overallArguments;
            this.DtmNode = dtmNode;
            this.ParentNodeId = parentNodeId;
            // An empty or null id is replaced by a freshly generated GUID string, so every
            // instance carries a non-empty DtmId; passing an existing id keeps it, which lets a
            // system tag survive the import.
            this.DtmId = string.IsNullOrEmpty(dtmId) ? GuidConverter.GuidToString(Guid.NewGuid()) : dtmId;
            this.ParentTopologyNode = parentTopologyNode;
            this.ParentChannelId = parentChannelId;
            this.ParentChannelLabel = parentChannelLabel;
            this.PredecessorNodeId = predecessorNodeId;
            // A null stack is replaced by an empty one so callers can always push into
            // ImportedNodes without a null check.
            this.ImportedNodes = importedNodes ?? new ImportedDtmNodeStack();

            // When only the channel id is given, the id doubles as the label, so the label is
            // never empty while an id exists; an explicit label is kept as is.
            if (string.IsNullOrEmpty(this.ParentChannelLabel) && !string.IsNullOrEmpty(this.ParentChannelId))
            {
                this.ParentChannelLabel = this.ParentChannelId;
            }
        }

        #endregion

        /// <summary>
        /// Gets or sets the overall import arguments.
        /// </summary>
        /// <value>The overall arguments.</value>
        public ImportOverallArguments OverallArguments
        {
            get { return this.overallArguments; }
            set { this.overallArguments = value; }
        }

        /// <summary>
        /// Gets or sets the topology node which shall be imported into the current DTM.
        /// </summary>
        /// <value>The topology node which shall be imported into teh current DTM.</value>
        public DtmNode DtmNode
        {
            get { return this.dtmNode; }
            set { this.dtmNode = value; }
        }

        /// <summary>
        /// Gets or sets the id of the parent node as plain string.
        /// Formatting is up to the implementing class.
        /// </summary>
        /// <value>ID of the parent node.</value>
        public string ParentNodeId
        {
            get { return this.parentNodeId; }
            set { this.parentNodeId = value; }
        }

        /// <summary>
        /// Gets or sets the id. If not preset, a new id is generated. This is needed for inserting the dtm.
        /// </summary>
        /// <value>Id.</value>
        public string DtmId
        {
            get { return this.dtmId; }
            set { this.dtmId = value; }
        }

        /// <summary>
        /// Gets or sets the parent topology node. 
        /// If this is <c>null</c>, the DTM will be appended to the root nodes (if the <see cref="DtmNode"/> does define root topology nodes).
        /// </summary>
        /// <value>The parent topology node.</value>
        public IDtmRuntimeDtmNode ParentTopologyNode
        {
            get { return this.parentTopologyNode; }
            set { this.parentTopologyNode = value; }
        }

        /// <summary>
        /// Gets or sets the communication channel id if the node should be added to an existing parent topology node (<see cref="ParentTopologyNode"/>).
        /// </summary>
        /// <value>Communication-channel-id as string.</value>
        public string ParentChannelId
        {
            get { return this.parentChannelId; }
            set { this.parentChannelId = value; }
        }

        /// <summary>
        /// Gets or sets the communication channel label if the node should be added to an existing parent topology node (<see cref="ParentTopologyNode"/>).
        /// </summary>
        /// <value>Communication-channel-label as string.</value>
        public string ParentChannelLabel
        {
            get { return this.parentChannelLabel; }
            set { this.parentChannelLabel = value; }
        }

        /// <summary>
        /// Gets or sets the predecessor node id if a special position is desired.
        /// </summary>
        /// <value>The predecessor node id.</value>
        public string PredecessorNodeId
        {
            get { return this.predecessorNodeId; }
            set { this.predecessorNodeId = value; }
        }

        /// <summary>
        /// Gets or sets the imported subnodes of this import data (alle children of the <see cref="DtmNode"/>).
        /// Imported data will be added here for rollback purpose in case of failure.
        /// </summary>
        /// <value>The imported nodes for this data.</value>
        public ImportedDtmNodeStack ImportedNodes
        {
            get { return this.importedNodes; }
            set { this.importedNodes = value; }
        }
    }
}
