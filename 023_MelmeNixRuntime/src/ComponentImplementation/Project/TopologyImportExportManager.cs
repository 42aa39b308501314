/*
 * Runs topology export and import on background threads and reports progress through
 * caller-supplied callbacks. Export walks DTM topology nodes depth first, has the DTM list export
 * each one, and hangs each child's exported node under the parent's matching channel. Import takes
 * each top-level DtmNode in turn: it imports the DTM into the DTM list, checks the protocol fit,
 * adds the DTM to the topology, and collects what was imported on a rollback stack. The shared
 * flags isExportRuning and isImportRuning take the return values of the progress callbacks. Once a
 * flag is false, recursion stops, and for import the collected nodes are rolled back. Export and
 * Import store their progress object in a field before starting the worker thread, which reads
 * that field.
 */
namespace MelmeNix.Runtime.ComponentImplementation.Project
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading;
    using Fdt;
    using Fdt.Frame.ImportExport;
    using MelmeNix.DtmRuntime;
    using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.ExtensionMethods;
    using Resources;
    using Utilities.Fdt3;

    internal class TopologyImportExportManager : BaseAspectsCore
    {
        #region Fields

        private readonly FrameProject actualProject;
        private readonly DtmTopology dtmTopology;
        private readonly DtmList dtmList;
        /// <summary>
        /// Set by Export before the worker starts; ExportData and ExportDtmNode report through it.
        /// </summary>
        private ITopologyExportProgress exportProgress;
        /// <summary>
        /// Set by Import before the worker starts; ImportData reads it for ImportStart and
        /// ImportEnd.
        /// </summary>
        private ITopologyImportProgress importProgress;
        /// <summary>
        /// Becomes true once ExportStart accepts. Any progress callback that returns false clears
        /// it, which makes the recursive export return null and ExportData report ExportEnd(null).
        /// </summary>
        private bool isExportRuning;
        /// <summary>
        /// Becomes true once ImportStart accepts. Failure callbacks clear it, and it is also passed
        /// by ref to AddDtmCore, so the topology can stop the import too.
        /// </summary>
        private bool isImportRuning;
        /// <summary>
        /// Recreated on every ImportData run. ImportOneNode pushes each successful node's sub-stack
        /// here, and ImportData pops it in reverse order if the import stops.
        /// </summary>
        private ImportedDtmNodeStack importedNodesForRollback;

        #endregion

        #region Constructor

        /// <summary>
        /// Only stores the collaborators; nothing is checked for null here.
        /// </summary>
        public TopologyImportExportManager(IBaseAspects baseAspects, DtmTopology dtmTopology, DtmList dtmList, FrameProject project)
            : base(baseAspects)
        {
            this.dtmTopology = dtmTopology;
            this.dtmList = dtmList;
            this.actualProject = project;
        }
        #endregion

        #region Methods

        #region Export

        /// <summary>
        /// Exports the specified export progress.
        /// </summary>
        /// <param name="exportProgress">The export progress.</param>
        /// <param name="argumentiStartingNodeId">The starting node id.</param>
        /// <param name="argumentOnlyOfflineDTMs">if set to <c>true</c> [argument only of offline DT ms].</param>
        /// <param name="behavior">Export behavior.</param>
        public void Export(ITopologyExportProgress exportProgress, string argumentiStartingNodeId, bool argumentOnlyOfflineDTMs, ExportBehavior behavior)
        {
            this.exportProgress = exportProgress;

            // Bundles the arguments into one object, because a parameterized thread start accepts
            // a single object.
            TopologyExportArguments arges = new TopologyExportArguments(argumentiStartingNodeId, argumentOnlyOfflineDTMs, behavior);

            Thread expT = new Thread(this.ExportData);
            expT.Name = "TopologyExport";
            expT.IsBackground = true;
            // Copies the caller's UI culture so that resource strings produced on the worker match
            // the caller's language.
            expT.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
            expT.Start(arges);
        }
        #endregion

        #region Import

        /// <summary>
        /// Imports the data, and add them to the given DTM node argumentParentNode.
        /// </summary>
        /// <param name="importProgress">The import progress.</param>
        /// <param name="exportImport">Data to import.</param>
        /// <param name="parentNodeId">Id of the parent node, may by <c>null</c>.</param>
        /// <param name="predecessorNodeId">Id of the predecessor node, may by <c>null</c>.</param>
        /// <param name="keepOriginalOnlineState">If <c>true</c> the nodes will not be cloned online, argument onlineState will be ignored, otherwise the nodes will be forced to online state.</param>
        /// <param name="behavior">Import behavior.</param>
        public void Import(ITopologyImportProgress importProgress, TopologyImportExport exportImport, string parentNodeId, string predecessorNodeId, bool keepOriginalOnlineState, ImportBehavior behavior)
        {
            this.importProgress = importProgress;
            Thread impT = new Thread(this.ImportData);
            impT.Name = "TopologyImport";
            impT.IsBackground = true;
            impT.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
            // The total is counted on the calling thread before the worker starts. For example, a
            // root with one channel holding two children, one of which has a child of its own,
            // counts as 4.
            int nodeCount = GetNumberOfAllDtmNodes(exportImport.DtmNodes);
            // ForceOffline is the inverse of keepOriginalOnlineState.
            ImportOverallArguments overalArguments = new ImportOverallArguments(importProgress, true, nodeCount, behavior) { ForceOffline = !keepOriginalOnlineState };
            ImportArguments thredParms = new ImportArguments(overalArguments, exportImport, parentNodeId, predecessorNodeId);
            impT.Start(thredParms);
        }

        /// <summary>
        /// Counts only IDTMTopologyNode instances, but recurses into every child, so a non-DTM node
        /// still contributes its DTM descendants. A DTM root with two DTM children yields 3.
        /// </summary>
        private static int GetNumberOfAllTopologyNodes(ITopologyNode element)
        {
            int count = 0;
            if (element is IDTMTopologyNode)
            {
                count++;
            }

            count += element.ChildNodes.Sum(GetNumberOfAllTopologyNodes);

            return count;
        }

        /// <summary>
        /// Determine the total number of all data.
        /// </summary>
        /// <param name="nodes">List of DTM nodes.</param>
        /// <returns>Total number of data records.</returns>
        private static int GetNumberOfAllDtmNodes(IEnumerable<DtmNode> nodes)
        {
            // A null list counts 0, and null entries are skipped, so malformed import data never
            // throws here.
            if (nodes == null)
            {
                return 0;
            }

            int count = 0;
            foreach (DtmNode node in nodes)
            {
                if (node != null)
                {
                    count += GetNumberOfAllDtmNodes(node);
                }
            }

            return count;
        }

        /// <summary>
        /// Count the number of all data, starting with the argumentObject.
        /// </summary>
        /// <param name="dtmNode">DTM node.</param>
        /// <returns>Number of data.</returns>
        private static int GetNumberOfAllDtmNodes(DtmNode dtmNode)
        {
            if (dtmNode == null)
            {
                return 0;
            }

            // The node counts once, plus the children of each non-null channel. Nodes that sit in
            // no channel are not counted.
            int count = 1; // i.e. NODES ITSELF
            if (dtmNode.ChannelNodes != null)
            {
                foreach (CommunicationChannelNode communicationChannelNode in dtmNode.ChannelNodes)
                {
                    if (communicationChannelNode != null)
                    {
                        count += GetNumberOfAllDtmNodes(communicationChannelNode.ChildDtmNodes);
                    }
                }
            }

            return count;
        }

        #endregion

        /// <summary>
        /// Export DTMs from the topology starting with optional predefined starting nodes.
        /// This method will run in a separate thread.
        /// </summary>
        /// <param name="args">Arguments as TopologyExportArguments class</param>
        private void ExportData(object args)
        {
            TopologyExportArguments exportArguments = args as TopologyExportArguments;
            if (exportArguments == null)
            {
                // This is thrown on the worker thread, not to the caller of Export.
                throw new ArgumentException(Resources.RuntimeFrameResources.ArgumentExceptionArgumentIsNotAnInstanceOfExportArgs, "args");
            }

            // Fetch all topologyNodes which are to be exported
            List<ITopologyNode> nodesForExport = new List<ITopologyNode>();
            // An empty starting id exports every root node; otherwise only the subtree of the one
            // node found is exported.
            if (string.IsNullOrEmpty(exportArguments.StartingNodeId))
            {
                nodesForExport.AddRange(this.dtmTopology.RootNodes);
            }
            else
            {
                nodesForExport.Add(this.dtmTopology.FindNodeWithPreliminary(exportArguments.StartingNodeId));
            }

            // Count overall number of nodes which are to be exported
            int maxExportCount = nodesForExport.Sum(GetNumberOfAllTopologyNodes);
            // If ExportStart returns false, the export ends before any work is done, and ExportEnd
            // is not called.
            if (!this.exportProgress.ExportStart(maxExportCount))
            {
                return;
            }

            this.isExportRuning = true;

            // DtmNodes is null when the export stopped part way, because ExportDtmNodes then
            // returns null.
            TopologyImportExport exportData = new TopologyImportExport
            {
                SourceInfo = new SourceInfo(this.actualProject.ProjectID, string.Empty),
                DtmNodes = this.ExportDtmNodes(nodesForExport, exportArguments.OnlyForOffline, exportArguments.Behavior)
            };

            // If a callback stopped the export, the caller receives ExportEnd(null) and the
            // cleanup below is skipped.
            if (!this.isExportRuning)
            {
                this.exportProgress.ExportEnd(null);
                return;
            }

            this.exportProgress.ExportEnd(exportData);

            // Disposal of unused DTMs is queued on the thread pool only after the successful
            // result has been handed to ExportEnd.
            ThreadPool.QueueUserWorkItem(this.DisposeUnusedDtms);
        }

        /// <summary>
        /// Imports data as separate thread.
        /// </summary>
        /// <param name="args">Import arguments as an instance of <see cref="ImportArguments"/> class.</param>
        private void ImportData(object args)
        {
            // Convert args
            ImportArguments importArguments = args as ImportArguments;
            if (importArguments == null)
            {
                throw new ArgumentException(Resources.RuntimeFrameResources.ArgumentExceptionArgumentIsNotAnInstanceOfImportArgs, "args");
            }

            // If ImportStart returns false, nothing is imported and ImportEnd is not called.
            if (!this.importProgress.ImportStart(importArguments.Arguments.TotalCount))
            {
                return;
            }

            this.isImportRuning = true;

            this.importedNodesForRollback = new ImportedDtmNodeStack();

            if (importArguments.ImportData.DtmNodes != null)
            {
                this.ImportDtmNodes(importArguments.Arguments, importArguments.ImportData.DtmNodes, importArguments.ParentNodeId, importArguments.PredecessorNodeId);
            }

            // Rollback runs only when the import stopped. Nodes whose own failure was reported
            // were already rolled back inside ImportOneNode and never reached this stack.
            if (!this.isImportRuning)
            {
                // Rollback ...
                this.RollbackDataImport(this.importedNodesForRollback);
            }

            // ImportEnd is called whether or not a rollback ran.
            this.importProgress.ImportEnd();
        }

        private void RollbackDataImport(ImportedDtmNodeStack importedNodeStack)
        {
            // Pop takes the last-pushed entry first, so later imports are undone before earlier
            // ones. Each entry is removed from the topology first and then from the DTM list. An
            // exception is logged and the loop goes on, and since Pop has already removed the
            // entry, the loop still ends.
            while (importedNodeStack.Any())
            {
                try
                {
                    ImportedDtmNodeInfo rollBackNode = importedNodeStack.Pop();
                    string dtmID = rollBackNode.DtmId;

                    // First Step - Topology node
                    this.dtmTopology.RollbackImportedDtm(dtmID, rollBackNode.ParentNodeId);

                    // Second Step - DTM
                    this.dtmList.RemoveDTM(dtmID, true);
                }
                catch (Exception rollbackEx)
                {
                    this.LogEvent(LogEventTypeEnum.Error, rollbackEx.Message);
                }
            }
        }

        #region Export helper

        #region Recursive functions

        /// <summary>
        /// Every node passed in must be a DTM node, or NotSupportedException is thrown. Null
        /// results (skipped or failed nodes) are left out, and null is returned as soon as the
        /// export stops.
        /// </summary>
        private FdtList<DtmNode> ExportDtmNodes(IEnumerable<ITopologyNode> nodes, bool onlyForOffline, ExportBehavior behavior)
        {
            FdtList<DtmNode> exportedNodes = new FdtList<DtmNode>();

            foreach (ITopologyNode childNode in nodes)
            {
                IDTMTopologyNode dtmNode = childNode as IDTMTopologyNode;

                if (dtmNode == null)
                {
                    throw new NotSupportedException("The given node shall be a dtm node.");
                }

                DtmNode dtmserlNode = this.ExportDtmNode(dtmNode, onlyForOffline, behavior);
                if (!this.isExportRuning)
                {
                    return null;
                }

                if (dtmserlNode != null)
                {
                    exportedNodes.Add(dtmserlNode);
                }
            }

            return exportedNodes.GetValidList();
        }

        /// <summary>
        /// When onlyForOffline is false and ExportEvenOnline is not set, the DTM must pass
        /// VerifyDtmIsOffline. Otherwise the error is reported, and this node and its whole subtree
        /// are skipped. When onlyForOffline is true, no offline check is made.
        /// </summary>
        private DtmNode ExportDtmNode(IDTMTopologyNode dtmNode, bool onlyForOffline, ExportBehavior behavior)
        {
            IDTMListItem dtm = null;

            bool exportDtm = true;
            if (!onlyForOffline)
            {
                if (!behavior.ExportEvenOnline)
                {
                    try
                    {
                        this.dtmList.VerifyDtmIsOffline(dtmNode.NodeID);
                    }
                    catch (InvalidDTMStateException ex)
                    {
                        exportDtm = false;
                        this.isExportRuning = this.exportProgress.ExportNodeError(dtmNode, this.dtmList[dtmNode.NodeID], ex);
                    }
                }
            }

            if (exportDtm)
            {
                try
                {
                    // The second argument is the inverse of onlyForOffline.
                    DtmNode exportNode = this.dtmList.ExportDtm(dtmNode.NodeID, !onlyForOffline, behavior);

                    foreach (ITopologyNode childNode in dtmNode.ChildNodes)
                    {
                        IDTMTopologyNode childDtmNode = (IDTMTopologyNode)childNode;
                        DtmNode childItemNode = this.ExportDtmNode(childDtmNode, onlyForOffline, behavior);
                        if (!this.isExportRuning)
                        {
                            return null;
                        }

                        // A child that was skipped or failed is simply left out; it does not abort
                        // the export of its parent.
                        if (childItemNode == null)
                        {
                            continue;
                        }

                        // The channel the child uses toward this parent is matched against the
                        // exported channels by Id. If there is no match, a warning is logged and
                        // the child's exported data is dropped.
                        string channelId = childDtmNode.GetCommChannelID(dtmNode.NodeID);
                        CommunicationChannelNode fittingChannel = exportNode.ChannelNodes.FirstOrDefault(ch => ch.Id == channelId);
                        if (fittingChannel == null)
                        {
                            string errStr = string.Format(DTMContainerResources.DTMContainer065, childItemNode.DtmSystemGuiLabel, exportNode.DtmSystemGuiLabel);
                            this.LogEvent(LogEventTypeEnum.Warning, errStr);
                        }
                        else
                        {
                            // The channel's child list is created on first use.
                            if (fittingChannel.ChildDtmNodes == null)
                            {
                                fittingChannel.ChildDtmNodes = new FdtList<DtmNode>();
                            }

                            fittingChannel.ChildDtmNodes.Add(childItemNode);
                        }
                    }

                    // Progress is reported after all children are done, so children are reported
                    // before their parents (post-order).
                    dtm = this.dtmList[dtmNode.NodeID];
                    this.isExportRuning = this.exportProgress.ExportedNode(dtmNode, dtm, exportNode);

                    return exportNode;
                }
                catch (ArgumentNullException ex)
                {
                    // An ArgumentNullException is wrapped into a causal RuntimeFrameException
                    // before reporting. Exception types other than these two propagate out of the
                    // export thread.
                    RuntimeFrameException causalException = Exceptions.RuntimeFrameException.GetCausalException(this, ex.Message, ex);
                    this.isExportRuning = this.exportProgress.ExportNodeError(dtmNode, this.dtmList[dtmNode.NodeID], causalException);
                }
                catch (RuntimeFrameException ex)
                {
                    this.isExportRuning = this.exportProgress.ExportNodeError(dtmNode, this.dtmList[dtmNode.NodeID], ex);
                }
            }

            return null;
        }

        #endregion
        #endregion

        #region Import helper

        #region Recursive functions

        private void ImportDtmNodes(ImportOverallArguments arguments, IEnumerable<DtmNode> importList, string parentNodeId, string predecessorNodeId)
        {
            // lastNodeId starts empty and then holds the id of the last sibling imported
            // successfully. It is passed as previousSubNodeId, so siblings A, B, C are placed in
            // order, each after the previous one that succeeded.
            string lastNodeId = string.Empty;
            foreach (DtmNode exportData in importList)
            {
                IDTMTopologyNode importedNode = this.ImportOneNode(arguments, exportData, parentNodeId, predecessorNodeId, lastNodeId);
                List<string> parentList;
                // For a root import the keep-list is null; otherwise it holds only the parent id.
                // DisposeUnusedDtms runs after every node, including failed ones, and before the
                // stop check.
                if (string.IsNullOrWhiteSpace(parentNodeId))
                {
                    parentList = null;
                }
                else
                {
                    parentList = new List<string>();
                    parentList.Add(parentNodeId);
                }

                List<string> dtmsToKeepOnNonExistingParent = parentList;
                this.dtmList.DisposeUnusedDtms(dtmsToKeepOnNonExistingParent);

                if (!this.isImportRuning)
                {
                    break; // Exit Loop
                }

                if (importedNode != null)
                {
                    lastNodeId = importedNode.NodeID;
                }
            }
        }

        private IDTMTopologyNode ImportOneNode(ImportOverallArguments arguments, DtmNode importData, string parentNodeId, string predecessorNodeId, string previousSubNodeId, bool addToTopology = true)
        {
            // This per-node stack reaches the DTM list through internalArg. It is merged into the
            // master stack only if the whole node succeeds.
            ImportedDtmNodeStack subNodeStack = new ImportedDtmNodeStack();
            ImportDtmNodeArguments internalArg;

            // Add Dtm to DtmList
            IDTMListItem newDtm;
            try
            {
                string systemTag = null;
                // With KeepDtmSystemTags set, the imported system tag becomes the DTM id.
                // Otherwise the null id makes ImportDtmNodeArguments generate a new GUID.
                if (arguments.Behavior.KeepDtmSystemTags)
                {
                    systemTag = GuidConverter.GuidToString(importData.DtmSystemTag);
                }

                internalArg = new ImportDtmNodeArguments(arguments, importData, parentNodeId, systemTag);
                internalArg.ImportedNodes = subNodeStack; // set stack in case of failure
                newDtm = this.dtmList.ImportDtm(internalArg);
            }
            catch (RuntimeFrameException exr)
            {
                string dtmId = GuidConverter.GuidToString(importData.DtmSystemTag);
                // No DTM exists at this point, so the type information for the failure report is
                // built from the import data.
                ITypeInfoProvider dtmTypeInfo = this.IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>(resolveSingleton: true).CreateTypeInfoProvider(importData);

                // An InternalCancelException stops the import without calling
                // InformNodeImportFailure. For any other error, the callback's return value
                // decides whether the import continues.
                this.isImportRuning = !(exr is InternalCancelException) && arguments.InformNodeImportFailure(importData, dtmId, dtmTypeInfo, exr);

                return null;
            }

            if (addToTopology)
            {
                // Nothing is in the topology yet, so a rejected add only rolls back the DTM list
                // entries on the sub-stack.
                bool validAdd = this.ValidAdd(newDtm.DTMTypeInfo, parentNodeId, predecessorNodeId);
                if (!validAdd)
                {
                    string dtmId = newDtm.DTMID;
                    ITypeInfoProvider dtmTypeInfo = newDtm.DTMTypeInfo;

                    // Exception because the current dtm can't be added to the parent
                    this.dtmList.RollbackImportedNodes(subNodeStack);

                    RuntimeFrameException addException = new TopologyValidateAddException(this, dtmId, RuntimeFrameResources.RuntimeFrameExceptionImportedDtmCanNotBeAddedToSelectedParent);
                    this.isImportRuning = arguments.InformNodeImportFailure(importData, dtmId, dtmTypeInfo, addException);

                    return null;
                }
            }

            bool performViewInsert = addToTopology;
            // Creating the DTO is allowed when the node goes into the topology, or when the import
            // carries no DTM data.
            bool canCreateDto = addToTopology || !arguments.WithDtmData;

            IDTMTopologyNode topoNode = null;
            try
            {
                AddDtmArguments parms = new AddDtmArguments(newDtm.DTMID, parentNodeId, predecessorNodeId, previousSubNodeId, performViewInsert, canCreateDto, true, arguments.Behavior, internalArg);

                // The flag is passed by ref so that AddDtmCore can clear it while the node is
                // being added.
                topoNode = this.dtmTopology.AddDtmCore(parms, ref this.isImportRuning);
            }
            catch (InternalCancelException)
            {
                // On cancel, only this node's sub-stack is rolled back here. ImportDtmNodes then
                // breaks out of its loop, and ImportData rolls back the nodes imported earlier.
                this.isImportRuning = false;

                // Canceled
                this.RollbackDataImport(subNodeStack);

                return null;
            }
            catch (RuntimeFrameException exr)
            {
                // The failure is reported with the DTM's TAG. topoNode is still null, because
                // AddDtmCore threw before assigning it.
                string tag = newDtm.TAG;
                ITypeInfoProvider dtmTypeInfo = newDtm.DTMTypeInfo;

                this.RollbackDataImport(subNodeStack);

                this.isImportRuning = arguments.InformNodeImportFailure(importData, tag, dtmTypeInfo, exr);
                return topoNode;
            }

            // SUCCESS - Push imported nodes onto master stack for next level DTMs
            this.importedNodesForRollback.Push(subNodeStack);

            return topoNode;
        }
        #endregion

        #region Helper

        /// <summary>
        /// At root level (empty parentId), a DTM is allowed only if its required protocols are null
        /// or empty. Under a parent, it is allowed only if it has required protocols and
        /// GetMatchingProtocolsWithParentChannel returns at least one match. A DTM with no required
        /// protocols is therefore rejected under a parent.
        /// </summary>
        private bool ValidAdd(ITypeInfoProvider dtmTypeInformation, string parentId, string predecessorId)
        {
            if (dtmTypeInformation == null)
            {
                throw new ArgumentNullException("dtmTypeInformation");
            }

            var requiredProtocols = dtmTypeInformation.RequiredProtocols;

            bool ret = false;
            if (string.IsNullOrEmpty(parentId)) // to a root node
            {
                if (requiredProtocols == null)
                {
                    ret = true;
                }
                else if (requiredProtocols.Any() == false)
                {
                    ret = true;
                }
            }
            else if (requiredProtocols != null && requiredProtocols.Any())
            {
                var matchingProtocols = this.dtmTopology.GetMatchingProtocolsWithParentChannel(dtmTypeInformation, parentId, predecessorId);

                var foundMap = matchingProtocols.Any();
                return foundMap;
            }

            return ret;
        }

        /// <summary>
        /// The object parameter matches the thread-pool callback signature and is ignored.
        /// </summary>
        private void DisposeUnusedDtms(object arguments)
        {
            this.actualProject.DtmContainerManager.DisposeUnusedDtms(false, null);
        }
        #endregion
        #endregion
        #endregion

        #region Nested types

        /// <summary>
        /// Arguments passed to the export thread.
        /// </summary>
        private sealed class TopologyExportArguments
        {
            /// <summary>
            /// Read-only fields, fixed when Export creates the object and read only by ExportData.
            /// </summary>
            private readonly string startingNodeId;
            private readonly bool onlyForOffline;
            private readonly ExportBehavior behavior;

            public TopologyExportArguments(string startingNodeId, bool onlyForOffline, ExportBehavior behavior)
            {
                this.startingNodeId = startingNodeId;
                this.onlyForOffline = onlyForOffline;
                this.behavior = behavior;
            }

            public string StartingNodeId
            {
                get { return this.startingNodeId; }
            }

            public bool OnlyForOffline
            {
                get { return this.onlyForOffline; }
            }

            public ExportBehavior Behavior
            {
                get { return this.behavior; }
            }
        }

        /// <summary>
        /// Arguments passed to the import thread.
        /// </summary>
        private sealed class ImportArguments
        {
            /// <summary>
            /// Read-only fields, fixed by Import before the thread starts and consumed once by
            /// ImportData.
            /// </summary>
            private readonly ImportOverallArguments arguments;
            private readonly TopologyImportExport importData;
            private readonly string parentNodeId;
            private readonly string predecessorNodeId;

            public ImportArguments(ImportOverallArguments arguments, TopologyImportExport importData, string parentNodeId, string predecessorNodeId)
            {
                this.arguments = arguments;
                this.importData = importData;
                this.parentNodeId = parentNodeId;
                this.predecessorNodeId = predecessorNodeId;
            }

            public ImportOverallArguments Arguments
            {
                get { return this.arguments; }
            }

            public TopologyImportExport ImportData
            {
                get { return this.importData; }
            }

            public string ParentNodeId
            {
                get { return this.parentNodeId; }
            }

            public string PredecessorNodeId
            {
                get { return this.predecessorNodeId; }
            }
        }

        #endregion

    }
}
