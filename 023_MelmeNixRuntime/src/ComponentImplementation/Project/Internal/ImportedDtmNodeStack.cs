namespace MelmeNix.Runtime.ComponentImplementation.Project.Internal
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Linq;

    using Fdt.Frame.ImportExport;

    /// <summary>
    /// Class for storing the import data. This is needed in case of failure. Descending data is grouped with <see cref="ImportedDtmNodeStack"/>.
    /// </summary>
    internal class ImportedDtmNodeInfo
    {
        #region Fields

        private readonly string dtmId;
        private string parentNodeId;
        private DtmNode importData;
        private ITopologyNode importedNode;
        private IDTMListItem dtmListItem;

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="ImportedDtmNodeInfo"/> class.
        /// </summary>
        /// <param name="importData">The import data.</param>
        /// <param name="dtmListItem">The DTM list item.</param>
        /// <param name="importedNode">The imported node.</param>
        /// <param name="parentNodeId">Id of the parent node.</param>
        public ImportedDtmNodeInfo(DtmNode importData, IDTMListItem dtmListItem, ITopologyNode importedNode, string parentNodeId)
        {
            this.ImportData = importData;
            this.ImportedNode = importedNode;
            this.DtmListItem = dtmListItem;
            this.ParentNodeId = parentNodeId;
            // The id is copied once at construction, so later changes to DtmListItem do not change
            // DtmId; a null dtmListItem throws here.
            this.dtmId = dtmListItem.DTMID;
        }

        #endregion

        public string DtmId
        {
            get { return this.dtmId; }
        }

        public string ParentNodeId 
        {
            get { return this.parentNodeId; }
            set { this.parentNodeId = value; }
        }


        public DtmNode ImportData 
        {
            get { return this.importData; }
            set { this.importData = value; }
        }

        public ITopologyNode ImportedNode
        {
            get { return this.importedNode; }
            set { this.importedNode = value; }
        }

        public IDTMListItem DtmListItem
        {
            get { return this.dtmListItem; }
            set { this.dtmListItem = value; }
        }
    }

    /// <summary>
    /// Last-in, first-out list of imported nodes, so rollback removes children before the parents
    /// they were added under.
    /// </summary>
    internal class ImportedDtmNodeStack
    {
        #region Fields

        private List<ImportedDtmNodeInfo> stack;

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="ImportedDtmNodeStack"/> class.
        /// </summary>
        public ImportedDtmNodeStack()
        {
            this.stack = new List<ImportedDtmNodeInfo>();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Determines whether this stack contains any element. 
        /// </summary>
        /// <returns><c>true</c> if this stack is not empty, <c>false</c> otherwise.</returns>
        public bool Any()
        {
            return stack.Any();
        }

        /// <summary>
        /// Get the first element and remove it from the stack.
        /// </summary>
        /// <returns>The first element in the stack.</returns>
        /// <exception cref="InvalidOperationException">If the stack is empty.</exception>
        public ImportedDtmNodeInfo Pop()
        {
            // Pop takes the last element, the one most recently pushed, not index zero.
            int count = this.stack.Count;
            if (count == 0)
            {
                throw new InvalidOperationException("The stack is empty");
            }

            int lastIndex = count - 1;
            ImportedDtmNodeInfo head =  this.stack[lastIndex];
            this.stack.RemoveAt(lastIndex);
            return head;
        }

        /// <summary>
        /// Insert a node on top of the stack.
        /// </summary>
        /// <param name="nodeInfo">Node info.</param>
        public void Push(ImportedDtmNodeInfo nodeInfo)
        {
            this.stack.Add(nodeInfo);
        }

        /// <summary>
        /// Insert a whole stalk on top of the current stack.
        /// </summary>
        /// <param name="importedNodeStack">Stalk with nodes which will be appended to the actual stack.</param>
        public void Push(ImportedDtmNodeStack importedNodeStack)
        {
            if (importedNodeStack != null)
            {
                // Appends the other stack in its own order, so its newest entry becomes the top
                // here; a null argument is ignored and the source stack is left unchanged.
                this.stack.AddRange(importedNodeStack.stack);
            }
        }

        /// <summary>
        /// Gets a snapshot of stack as a new instance. Changes will not be reflected in this instance.
        /// </summary>
        /// <returns>Snapshot of current stack</returns>
        public ReadOnlyCollection<ImportedDtmNodeInfo> GetSnapshot()
        {
            // A copy is taken so later Push or Pop calls do not alter the returned collection.
            return (new List<ImportedDtmNodeInfo>(this.stack)).AsReadOnly();
        }

        #endregion
    }


}
