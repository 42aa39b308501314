/*
 * Keeps the runtime tree of DTM nodes and environment communication channel nodes for a frame
 * project, and carries out its structural changes: validate, add, remove, move, reposition,
 * replace, import, export, and bringing DTMs online or offline. Nodes live in two id-keyed maps.
 * The active map is persisted through the project data and root id list; the preliminary map holds
 * nodes being imported or moved that are not yet in runtime use, and adding one under an active
 * parent promotes it with its preliminary children. Public entry points check arguments and
 * existence, refuse writes on a read-only project, change the node links, flush node data, save
 * engineering data and raise topology events. The parent is told about changes through a
 * communication channel container built for the parent DTM or environment channel, and a lazily
 * resolved DTM container manager loads DTMs, reads their channel infos and tracks busy and online
 * state.
 */
using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt3;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace MelmeNix.Runtime.ComponentImplementation.Project
{
    /// <summary>
    /// Contains the topology functionality that is provided to the FRAME (i.e. the DTM runtime interface
    /// <see cref="MelmeNix.DtmRuntime.IDtmRuntimeTopology"/>) and to external user of the FRAME (i.e. the
    /// <see cref="ITopology"/> interface).
    /// </summary>
    internal class DtmTopology : BaseAspectsCore, ILoggingAspectProvider, MelmeNix.DtmRuntime.IDtmRuntimeTopology, ITopology
    {
        #region Private fields

        /// <summary>
        /// Source of the project data (topology node data and root id list), the runtime DTM list,
        /// DTM logging, saving of engineering data and the data access mode that AssertStrictMode
        /// checks.
        /// </summary>
        private readonly FrameProject frameProject;
        /// <summary>
        /// DTM list used to check that DTM ids exist, to read type information, to swap a DTM's
        /// type on replace and to remove child DTMs of discarded preliminary nodes.
        /// </summary>
        private readonly DtmList dtmList;
        /// <summary>
        /// Environment callbacks; GetCommunicationChannel casts it to the FDT-version-specific
        /// environment interface of an environment channel, and new channel nodes refresh their
        /// channel info from it.
        /// </summary>
        private readonly MelmeNix.Runtime.Callbacks.IEnvironment environment;
        /// <summary>
        /// Active nodes keyed by their id string: the nodes that AllNodes exposes, FindNode
        /// searches and whose data is flushed into the project.
        /// </summary>
        private readonly IDictionary<string, MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode>
            nodesByIdDictionary;

        /// <summary>
        /// Nodes that exist but are not in runtime use, created by AddPreliminaryDtmNode or parked
        /// here by MoveDtmCore between removal and re-add. GetNode falls back to this map, and
        /// ActivatePreliminaryNode promotes entries to the active map once they hang below an
        /// active parent or become a root.
        /// </summary>
        private readonly IDictionary<string, MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode>
            preliminaryNodesByIdDictionary;

        /// <summary>
        /// Ids hidden from FindNodeWithPreliminary while a HiddenDtmReleaser is alive;
        /// HideTemporarily keeps each id at most once, so overlapping hides of one id share a
        /// single entry.
        /// </summary>
        private readonly List<Guid> hiddenNodesList;
        /// <summary>
        /// Lock taken around map changes and lookups in GetNode, FindNode and the check helpers,
        /// and around the hidden id list.
        /// </summary>
        private readonly object objectLocker;
        private readonly TopologyEvents events;

        /// <summary>
        /// Null until GetDtmContainerManager first resolves it from the IoC container; cached
        /// afterwards.
        /// </summary>
        private MelmeNix.DtmRuntime.IDtmContainerManager dtmContainerManager;

        #endregion

        #region Constructors

        /// <summary>
        /// Starts with empty maps; nodes are filled in later by LoadNodesEngineeringData or by adds
        /// and channel registrations.
        /// </summary>
        public DtmTopology(IBaseAspects asp, FrameProject project, DtmList dtmList,
                           MelmeNix.Runtime.Callbacks.IEnvironment environment)
            : base(asp)
        {
            this.frameProject = project;
            this.dtmList = dtmList;
            this.environment = environment;
            nodesByIdDictionary
                = new Dictionary<string, MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode>();
            preliminaryNodesByIdDictionary
                = new Dictionary<string, MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode>();
            this.hiddenNodesList = new List<Guid>();
            objectLocker = new object();
            this.events = new TopologyEvents();
        }

        #endregion

        #region Public methods

        #region ITopology implementation

        /// <summary>
        /// Returns the topology nodes which are stored as root nodes of the DTM topology.
        /// </summary>
        public ITopologyNodeCollection RootNodes
        {
            // Each root id is resolved through GetNode, so a preliminary node still in the root
            // list is included and an id with no node is skipped.
            get { return CreateCollectionByNodeIds(GetRootNodeIds()); }
        }

        /// <summary>
        /// Returns a collection of all topology nodes that belong to the DTM topology, independent from
        /// covered or not.
        /// </summary>
        public ITopologyNodeCollection AllNodes
        {
            get
            {
                // Wraps the active map only, so preliminary nodes are not in this collection;
                // SetDtmOnline, SetDtmOffline and the replace methods use it to reject ids that
                // are not active.
                var nodesCollection = new TopologyNodeCollection(nodesByIdDictionary);
                return nodesCollection;
            }
        }

        /// <summary>
        /// Gets the events of the topology.
        /// </summary>
        public ITopologyEvents Events
        {
            get { return this.events; }
        }

        #region Methods

        /// <summary>
        /// Checks if it is allowed to assign a DTM to a given parent node.
        /// </summary>
        /// <param name="typeInfo">Type information of the DTM which has to be validated.</param>
        /// <param name="parentChannelId">
        /// The unique identifier of the parent node to which the DTM is assigned. Could be an
        /// empty string or <see langword="null"/> if the DTM is not assigned to a parent.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if it is allowed to assign the DTM to the passed parent, otherwise
        /// <see langword="false"/>.
        /// </returns>
        /// <exception cref="ArgumentNullException">
        /// <paramref name="typeInfo"/> is <see langword="null"/>.
        /// </exception>
        public bool ValidateFitDTM(ITypeInfoProvider typeInfo, string parentChannelId)
        {
            if (typeInfo == null)
            {
                throw new ArgumentNullException("typeInfo");
            }

            // Communication DTMs fit only as roots: the result is true exactly when no parent id
            // is given, and no existence or protocol check runs.
            if (typeInfo.DTMType == Fdt.Dtm.DtmCategory.Communication)
            {
                return string.IsNullOrEmpty(parentChannelId);
            }

            // Any other category needs a parent, so an empty or null parent id means it does not
            // fit.
            if (string.IsNullOrEmpty(parentChannelId))
            {
                return false;
            }

            // Throws ArgumentOutOfRangeException for an unknown parent; environment channel nodes
            // are accepted as parents.
            this.CheckDtmExistence(parentChannelId, "parentChannelId", true);
            // Compares the DTM's required protocols with the parent's supported ones: an
            // environment channel node's own list, or for a DTM parent the supported protocols of
            // its type as a whole rather than of one channel. For example, required [P1] against
            // supported [P1, P2] gives [P1], so the DTM fits.
            var matchingProtocols = GetMatchingProtocolsWithParent(typeInfo, parentChannelId);
            return matchingProtocols.Any();
        }

        /// <inheritdoc />
        public bool ValidateAddDTM(string dtmNodeId, string parentNodeId, string parentChannelId)
        {
            // A null id throws ArgumentNullException and an empty one ArgumentException, each with
            // its own resource message.
            if (string.IsNullOrEmpty(dtmNodeId))
            {
                throw dtmNodeId == null
                    ? new ArgumentNullException(
                        "dtmNodeId", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId)
                    : new ArgumentException(
                        RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "dtmNodeId");
            }

            // With a parent given, only a null channel id throws here; an empty channel id is left
            // to CheckCommChannelExistence, which compares it with the parent's channel ids.
            if (string.IsNullOrEmpty(parentChannelId) && !string.IsNullOrEmpty(parentNodeId))
            {
                if (parentChannelId == null)
                {
                    throw new ArgumentNullException(
                        "parentChannelId", RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId);
                }
            }

            // The DTM must be in the DTM list; false skips the shortcut that accepts active
            // environment channel nodes.
            this.CheckDtmExistence(dtmNodeId, "dtmNodeId", false);
            // An empty parent id passes and means a root; otherwise the parent must be an active
            // or preliminary node, and a preliminary or DTM parent must also be in the DTM list.
            this.CheckDtmExistence(parentNodeId, "parentNodeId", true);
            this.CheckCommChannelExistence(parentNodeId, parentChannelId, "parentChannelId");

            // No predecessor and appendAtEnd true, so GetPredecessor takes the last child already
            // in the target channel as the predecessor the parent channel validates against.
            return ValidateAddDtmCore(dtmNodeId, parentNodeId, parentChannelId, null, true);
        }

        /// <inheritdoc />
        public bool ValidateAddDTM(string dtmNodeId, string parentNodeId, string parentChannelId,
                                   string predecessorNodeId)
        {
            if (string.IsNullOrEmpty(dtmNodeId))
            {
                throw dtmNodeId == null
                    ? new ArgumentNullException(
                        "dtmNodeId", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId)
                    : new ArgumentException(
                        RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "dtmNodeId");
            }

            if (string.IsNullOrEmpty(parentChannelId) && !string.IsNullOrEmpty(parentNodeId))
            {
                if (parentChannelId == null)
                {
                    throw new ArgumentNullException(
                        "parentChannelId", RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId);
                }
            }

            this.CheckDtmExistence(dtmNodeId, "dtmNodeId", false);
            this.CheckDtmExistence(parentNodeId, "parentNodeId", true);
            this.CheckCommChannelExistence(parentNodeId, parentChannelId, "parentChannelId");
            // The predecessor may be empty; with appendAtEnd false below, an empty predecessor is
            // validated as Guid.Empty instead of the channel's last child.
            this.CheckDtmExistence(predecessorNodeId, "predecessorNodeId", true);

            return ValidateAddDtmCore(dtmNodeId, parentNodeId, parentChannelId, predecessorNodeId, false);
        }

        /// <inheritdoc />
        public IDTMTopologyNode AddDTM(string dtmNodeId, string parentNodeId, string parentChannelId,
                                       bool informParent)
        {
            // No predecessor and true in the seventh argument, the position MoveDtmCore fills from
            // its appendAtEnd flag; AddDtmCore then derives the predecessor itself.
            var addArguments = new AddDtmArguments(dtmNodeId, parentNodeId, parentChannelId, null,
                                                   informParent, true, true, null, null);
            var dtmNode = AddDtmCore(addArguments);
            return dtmNode;
        }

        /// <inheritdoc />
        public IDTMTopologyNode AddDTM(string dtmNodeId, string parentNodeId, string parentChannelId,
                                       string predecessorNodeId, bool informParent)
        {
            // Explicit predecessor and false in the appendAtEnd position, so AddDtmCore keeps
            // predecessorNodeId instead of looking up the last child.
            var addArguments = new AddDtmArguments(dtmNodeId, parentNodeId, parentChannelId,
                                                   predecessorNodeId, informParent, true, false, null, null);
            var dtmNode = AddDtmCore(addArguments);
            return dtmNode;
        }

        /// <inheritdoc />
        public IDTMTopologyNode AddDTM(string dtmNodeId, string parentNodeId, string parentChannelId,
                                       DTMAddActionEnum addAction)
        {
            // evaluate
            bool informParent;
            bool persistOrder;
            // Maps the action onto two flags: AddOnlyNoOptimizeAndNoPersistOrder clears both,
            // AddOnlyAndPersistOrder only persists order, and AddAndBeNotifiedAndPersistOrder as
            // well as any other value informs the parent and persists order.
            switch (addAction)
            {
                case DTMAddActionEnum.AddOnlyNoOptimizeAndNoPersistOrder:
                    informParent = false;
                    persistOrder = false;
                    break;

                case DTMAddActionEnum.AddOnlyAndPersistOrder:
                    informParent = false;
                    persistOrder = true;
                    break;

                case DTMAddActionEnum.AddAndBeNotifiedAndPersistOrder:
                default:
                    informParent = true;
                    persistOrder = true;
                    break;
            }

            // create add arguments object
            var createObject = new AddDtmArguments(dtmNodeId, parentNodeId, parentChannelId, null,
                                                   informParent, persistOrder, true, null, null);
            var dtmNode = AddDtmCore(createObject);
            return dtmNode;
        }

        /// <inheritdoc />
        public bool ValidateRemoveDTM(string dtmNodeId, string parentChannelId)
        {
            if (string.IsNullOrEmpty(dtmNodeId))
            {
                throw dtmNodeId == null
                          ? new ArgumentNullException(
                                "dtmNodeId", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId)
                          : new ArgumentException(
                                RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "dtmNodeId");
            }

            // parentChannelId is checked as a node id here: it must exist when given (channel
            // nodes allowed), and the DTM must either list it among its parents or, when it is
            // empty, be a root.
            this.CheckDtmExistence(dtmNodeId, "dtmNodeId", false);
            this.CheckDtmExistence(parentChannelId, "parentChannelId", true);
            this.CheckDtmHasCommChannel(dtmNodeId, parentChannelId, "parentChannelId");

            try
            {
                // A busy DTM cannot be removed: the warning is logged against the DTM and false is
                // returned instead of throwing.
                bool dtmBusy = this.IsDtmBusy(dtmNodeId);
                if (dtmBusy)
                {
                    this.frameProject.LogDtmEvent(
                        dtmNodeId, LogEventTypeEnum.Warning,
                        TopologyResources.Topology026);
                    return false;
                }
            }
            catch (Exception ex)
            {
                // Failures while asking the container manager for the busy state surface as a
                // RuntimeFrameException with Topology031.
                throw RuntimeFrameException.GetCausalException(this, TopologyResources.Topology031, ex);
            }

            if (string.IsNullOrEmpty(parentChannelId))
            {
                // No special parent validation possible because the DTM has no parent.
                return true;
            }

            var parentNode = this.nodesByIdDictionary[parentChannelId];
            var dtm = (IDtmRuntimeDtmNode)this.nodesByIdDictionary[dtmNodeId];
            // Channel id the DTM occupies under this parent; the container for that channel of the
            // parent decides through ValidateRemoveChild and is disposed after the call.
            string parentCommunicationId = ((ITopologyNode)dtm).GetCommChannelID(parentChannelId);
            using (var parentCommunicationChannel = this.GetCommunicationChannel(
                parentNode, dtmNodeId, parentCommunicationId))
            {
                return parentCommunicationChannel.ValidateRemoveChild(GuidConverter.StringToGuid(dtmNodeId));
            }
        }

        /// <inheritdoc />
        public void RemoveDTM(string dtmNodeId, string parentChannelId, bool doValidation, bool refresh = true)
        {
                if (string.IsNullOrEmpty(dtmNodeId))
                {
                    throw dtmNodeId == null
                           ? new ArgumentNullException(
                                 "dtmNodeId", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId)
                           : new ArgumentException(
                                 RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "dtmNodeId");
                }

                // Converted before the checks; the Guid is still needed for the parent's
                // OnChildRemoved call after the topology links are gone.
                var dtmId = GuidConverter.StringToGuid(dtmNodeId);

                // Same existence and parent-link checks as ValidateRemoveDTM, so they also run
                // when doValidation is false.
                this.CheckDtmExistence(dtmNodeId, "dtmNodeId", false);
                this.CheckDtmExistence(parentChannelId, "parentChannelId", true);
                this.CheckDtmHasCommChannel(dtmNodeId, parentChannelId, "parentChannelId");

                // Write guard: a read-only project throws before anything changes.
                this.AssertStrictMode();

                if (doValidation)
                {
                    // With doValidation the checks run again inside ValidateRemoveDTM, and a busy
                    // DTM or a refusal by the parent channel turns into
                    // TopologyValidateRemoveException. Without it, neither the busy state nor the
                    // parent channel is consulted.
                    bool validationSucceed = this.ValidateRemoveDTM(dtmNodeId, parentChannelId);
                    if (!validationSucceed)
                    {
                        throw new TopologyValidateRemoveException(
                              this, parentChannelId, TopologyResources.Topology031);
                    }
                }

                try
                {
                    // For a root only the root id list and saved data change and NodeRemoved is
                    // raised; the node stays in the active map.
                    if (string.IsNullOrEmpty(parentChannelId))
                    {
                        // DTM is a single DTM and has no parent.
                        this.RemoveSingleDTM(dtmNodeId);
                    }
                    else
                    {
                        var dtmNode  = (IDtmRuntimeDtmNode)this.nodesByIdDictionary[dtmNodeId];
                        var parentNode = this.nodesByIdDictionary[parentChannelId];
                        // Read before RemoveExistingDTM drops the parent link, while the DTM still
                        // records which channel of this parent it uses.
                        string parentCommunicationId = dtmNode.GetCommChannelID(parentChannelId);

                        this.RemoveExistingDTM(dtmNode, parentNode, dtmNodeId, parentChannelId);

                        // With refresh false the topology is updated but the parent channel is not
                        // told through OnChildRemoved.
                        if (refresh)
                        {
                            using (var parentCommunicationChannel = this.GetCommunicationChannel(
                                parentNode, dtmNodeId, parentCommunicationId))
                            {
                                parentCommunicationChannel.OnChildRemoved(dtmId);
                            }
                        }
                    }
                }
                catch (Exception childEx)
                {
                    // Any failure, including one from the parent notification after the links were
                    // already removed, is wrapped with Topology005; the unlinking is not rolled
                    // back here.
                    throw RuntimeFrameException.GetCausalException(
                        this, TopologyResources.Topology005, childEx);
                }
        }

        /// <inheritdoc />
        public void MoveDTM(string dtmNodeId, string parentNodeId, string destParentNodeId,
                            string destParentChannelId, bool doValidation)
        {
            // appendAtEnd true with no predecessor, so AddDtmCore derives the destination
            // predecessor.
            this.MoveDtmCore(dtmNodeId, parentNodeId, destParentNodeId, destParentChannelId,
                             null, doValidation, true);
        }

        /// <inheritdoc />
        public void MoveDTM(string dtmNodeId, string parentNodeId, string destParentNodeId,
                            string destParentChannelId, string destPredecessorNodeId, bool doValidation)
        {
            // Explicit destination predecessor with appendAtEnd false.
            this.MoveDtmCore(dtmNodeId, parentNodeId, destParentNodeId, destParentChannelId,
                             destPredecessorNodeId, doValidation, false);
        }

        /// <inheritdoc />
        public bool ValidateRepositionDTM(string dtmNodeId, string parentNodeId, string successorNodeId)
        {
            if (dtmNodeId == null)
            {
                throw new ArgumentNullException(
                    "dtmNodeId", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId);
            }

            // A null id throws above; an id that converts to Guid.Empty is rejected as invalid.
            var dtmId = GuidConverter.StringToGuid(dtmNodeId);
            if (dtmId == Guid.Empty)
            {
                throw new ArgumentException(
                    RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "dtmNodeId");
            }

            var successorId = GuidConverter.StringToGuid(successorNodeId);

            // All three ids may name environment channel nodes; empty parent or successor ids pass
            // the existence checks.
            this.CheckDtmExistence(dtmNodeId, "dtmNodeId", true);
            this.CheckDtmExistence(parentNodeId, "parentChannelId", true);
            this.CheckDtmExistence(successorNodeId, "successorNodeId", true);
            // The DTM, and a given successor, must be children of parentNodeId, or roots when it
            // is empty.
            this.CheckDtmHasCommChannel(dtmNodeId, parentNodeId, "parentChannelId");
            if (!string.IsNullOrEmpty(successorNodeId))
            {
                this.CheckDtmHasCommChannel(successorNodeId, parentNodeId, "parentChannelId");
            }

            // Reordering among roots needs no parent consent, so once the checks pass it is valid.
            if (string.IsNullOrEmpty(parentNodeId))
            {
                return true;
            }

            // check if DTMs specified by position parameters are child DTMs of same parent channel.
            string parentChannelId = ((ITopologyNode)this.nodesByIdDictionary[dtmNodeId]).GetCommChannelID(parentNodeId);
            // Both DTMs must sit in the same channel of the parent: a DTM in channel A with a
            // successor in channel B logs Topology038 and Topology040 joined by the separator and
            // returns false.
            if (!string.IsNullOrEmpty(successorNodeId)
                && ((ITopologyNode)this.nodesByIdDictionary[successorNodeId]).GetCommChannelID(parentNodeId) != parentChannelId)
            {
                string msg = TopologyResources.Topology038 + TopologyResources.TopologySeperator
                            + TopologyResources.Topology040;
                this.LogTopologyNodeEvent(dtmNodeId, LogEventTypeEnum.Error, msg);
                return false;
            }

            var parentNode = this.nodesByIdDictionary[parentNodeId];
            // The parent's channel container decides through ValidateRepositionChild and is
            // disposed afterwards.
            using (var parentCommunicationChannel = this.GetCommunicationChannel(
                parentNode, dtmNodeId, parentChannelId))
            {
                return parentCommunicationChannel.ValidateRepositionChild(dtmId, successorId);
            }
        }

        /// <inheritdoc />
        public void RepositionDTM(string dtmNodeId, string parentNodeId, string successorNodeId,
                                  bool doValidation)
        {
            if (string.IsNullOrEmpty(dtmNodeId))
            {
                throw dtmNodeId == null
                          ? new ArgumentNullException("dtmNodeId",
                                RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId)
                          : new ArgumentException(
                                RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "dtmNodeId");
            }

            // Both ids are converted up front for the OnChildRepositioned call.
            var dtmId = GuidConverter.StringToGuid(dtmNodeId);
            var successorId = GuidConverter.StringToGuid(successorNodeId);

            // Existence and parent-link checks run whether or not doValidation is set.
            this.CheckDtmExistence(dtmNodeId, "dtmNodeId", true);
            this.CheckDtmExistence(parentNodeId, "parentNodeId", true);
            this.CheckDtmExistence(successorNodeId, "successorNodeId", true);
            this.CheckDtmHasCommChannel(dtmNodeId, parentNodeId, "parentNodeId");
            if (!string.IsNullOrEmpty(successorNodeId))
            {
                this.CheckDtmHasCommChannel(successorNodeId, parentNodeId, "parentNodeId");
            }

            // Write guard: a read-only project throws before any reordering.
            this.AssertStrictMode();

            // validate
            if (doValidation)
            {
                // Repeats the checks and asks the parent channel; a refusal throws
                // TopologyValidateRepositionException.
                var validationSucceeded = this.ValidateRepositionDTM(
                    dtmNodeId, parentNodeId, successorNodeId);
                if (!validationSucceeded)
                {
                    throw new TopologyValidateRepositionException(
                        this, parentNodeId, TopologyResources.Topology038);
                }
            }

            // do reposition
            try
            {
                // A root DTM is moved within the root id list and the project saved; no channel is
                // notified.
                if (string.IsNullOrEmpty(parentNodeId))
                {
                    this.RepositionSingleDTM(dtmNodeId, successorNodeId);
                }
                else
                {
                    IDtmRuntimeTopologyNode parentNode;
                    bool isPreliminary;
                    // The parent may still be preliminary; RepositionExistingDTM then only changes
                    // in-memory links and skips flushing.
                    this.GetNode(parentNodeId, out parentNode, out isPreliminary);
                    var dtm = (IDtmRuntimeDtmNode)this.nodesByIdDictionary[dtmNodeId];
                    // Channel id of the DTM under this parent, used to reach the parent's channel
                    // container for the notification.
                    string parentChannelId = dtm.GetCommChannelID(parentNodeId);

                    this.RepositionExistingDTM(
                        dtmNodeId, parentNode, successorNodeId, isPreliminary);

                    using (var parentCommunicationChannel = this.GetCommunicationChannel(
                        parentNode, dtmNodeId, parentChannelId))
                    {
                        parentCommunicationChannel.OnChildRepositioned(dtmId, successorId);
                    }
                }
            }
            catch (Exception eChild)
            {
                // Failures from relinking or from the parent's OnChildRepositioned are wrapped
                // with Topology041; the new order is kept.
                throw RuntimeFrameException.GetCausalException(
                    this, TopologyResources.Topology041, eChild);
            }
        }

        /// <inheritdoc />
        public ICommChannelNode RegisterCommChannel(string dtmCaption)
        {
            if (string.IsNullOrEmpty(dtmCaption))
            {
                throw dtmCaption == null
                          ? new ArgumentNullException(
                                "dtmCaption", RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId)
                          : new ArgumentException(
                                RuntimeFrameResources.ArgumentExceptionInvalidChannelId, "dtmCaption");
            }

            // Each registration gets a new GUID as node id, so registering the same caption twice
            // creates two separate channel nodes.
            string dtmid = GuidConverter.GuidToString(Guid.NewGuid());

            string logMsg = string.Format(CultureInfo.InvariantCulture, TopologyResources.Topology017, dtmCaption);
            this.LogEvent(LogEventTypeEnum.Information, logMsg);
            try
            {
                // Node data is created in the project first; the node then reads its channel info
                // from the environment and flushes it before it becomes visible in the active map
                // and the root list.
                var nodeData = this.frameProject.ProjectData.AddTopologyNodeData(dtmid);
                var node = new CommChannelNode(this, this, nodeData, dtmCaption);
                node.RefreshCommChannelInfo(this.environment);
                node.FlushData();
                this.nodesByIdDictionary.Add(dtmid, node);
                this.frameProject.ProjectData.RootNodeIds.Add(dtmid);
                // Saved once after the node is both in the map and in the root id list; NodeAdded
                // is raised with no parent.
                this.frameProject.SaveEngineeringData();
                this.events.OnNodeAdded(this, dtmid, null);
                this.LogEvent(LogEventTypeEnum.Information, TopologyResources.Topology018);

                return node;
            }
            catch (Exception ex)
            {
                // Any failure is wrapped with Topology007; steps already taken, such as the
                // created node data, are not undone.
                throw RuntimeFrameException.GetCausalException(this, TopologyResources.Topology007, ex);
            }
        }

        /// <inheritdoc />
        public void UnregisterCommChannel(string dtmId)
        {
            if (string.IsNullOrEmpty(dtmId))
            {
                throw dtmId == null
                          ? new ArgumentNullException(
                                "dtmId", RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId)
                          : new ArgumentException(
                                RuntimeFrameResources.ArgumentExceptionInvalidChannelId, "dtmId");
            }

            // Only the active map is consulted and the node type is not checked, so any active
            // node id is accepted here.
            this.CheckNodeExistence(dtmId, "dtmId");

            string logMsg = string.Format(CultureInfo.InvariantCulture, TopologyResources.Topology019, dtmId);
            this.LogEvent(LogEventTypeEnum.Information, logMsg);
            try
            {
                var node = this.nodesByIdDictionary[dtmId];

                // Children first drop this node as a parent and flush, so their persisted data no
                // longer points at it; then its own node data is removed.
                RemoveParentRelationsFromChildren(node);
                this.frameProject.ProjectData.RemoveTopologyNodeData(dtmId);

                lock (objectLocker)
                {
                    this.nodesByIdDictionary.Remove(dtmId);
                }

                // Dropped from the root id list and saved; NodeRemoved is raised with no parent.
                this.frameProject.ProjectData.RootNodeIds.Remove(dtmId);
                this.frameProject.SaveEngineeringData();

                this.events.OnNodeRemoved(this, dtmId, null);
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, TopologyResources.Topology008, ex);
            }
        }

        /// <inheritdoc />
        public void Export(ITopologyExportProgress  exportProgress, string exportFile, bool allDTMs)
        {
            // Delegates with a default ExportBehavior.
            var behavior = new ExportBehavior();
            this.Export(exportProgress, exportFile, allDTMs, behavior);
        }

        /// <inheritdoc />
        public void Export(
            ITopologyExportProgress exportProgress, string exportFilenName, bool allDtms,
            ExportBehavior exportBehavior)
        {
            if (exportProgress == null)
            {
                throw new ArgumentNullException("exportProgress");
            }
            if (exportBehavior == null)
            {
                throw new ArgumentNullException("exportBehavior");     
            }
            // exportFilenName is checked as a node id: empty stands for the whole topology,
            // otherwise it must name an existing DTM or channel node.
            this.CheckDtmExistence(exportFilenName, "exportFilenName", true);
            // Refuses an export that starts at an environment channel node, or a whole-topology
            // export when any root is one.
            this.CheckExportSupported(exportFilenName);

            // create manager object
            var manager = new TopologyImportExportManager(this, this, this.dtmList, this.frameProject);
            manager.Export(exportProgress, exportFilenName, allDtms, exportBehavior);
        }

        /// <inheritdoc />
        public void Import(
            ITopologyImportProgress importProgress, Fdt.Frame.ImportExport.TopologyImportExport importInfo,
            string importFileName, string parentChannelOfImportFile,
            bool parentChannelOfImportFileIsNewlyRegistered)
        {
            // Delegates with a default ImportBehavior.
            ImportBehavior behavior = new ImportBehavior();
            this.Import(importProgress, importInfo, importFileName, parentChannelOfImportFile, 
                        parentChannelOfImportFileIsNewlyRegistered, behavior);
        }

        /// <inheritdoc />
        public void Import(
            ITopologyImportProgress importProgress, Fdt.Frame.ImportExport.TopologyImportExport importInfo,
            string importFileName, string parentChannelOfImportFile,
            bool parentChannelOfImportFileIsNewlyRegistered, ImportBehavior importBehavior)
        {
            if (importProgress == null)
            {
                throw new ArgumentNullException("importProgress");
            }
            if (importInfo == null)
            {
                throw new ArgumentNullException("importInfo");
            }
            if (importBehavior == null)
            {
                throw new ArgumentNullException("importBehavior");
            }

            // importFileName is checked as a node id (empty allowed), and when it is given
            // parentChannelOfImportFile must be a channel of that node.
            this.CheckDtmExistence(importFileName, "importFile", true);
            this.CheckCommChannelExistence(
                importFileName, parentChannelOfImportFile, "parentChannelOfImportFile");

            // create manager object
            var manager = new TopologyImportExportManager(this, this, this.dtmList, this.frameProject);
            manager.Import(
                importProgress, importInfo, importFileName, parentChannelOfImportFile,
                parentChannelOfImportFileIsNewlyRegistered, importBehavior);
        }


        /// <inheritdoc />
        public void SetDtmOnline(
            Fdt.Dtm.ConnectMode connectMode, Fdt.Dtm.DeviceTypeCheckMode deviceCheckMode, string dtmId, string parentId)
        {
            IDtmRuntimeTopologyNode node = null;
            ICommChannelContainer communicationChannel = null;
            var dtmGuid = GuidConverter.StringToGuid(dtmId);

            var dtms = this.frameProject.DTMs;
            // Only active nodes can go online; preliminary or unknown ids throw
            // InvalidOperationException.
            if (!this.AllNodes.Contains(dtmId))
            {
                throw new InvalidOperationException(FrameProjectResources.DTMContainerMng010);
            }

            var currentNode = this.AllNodes[dtmId];
            var parentNodes = currentNode.ParentNodes;
            // Picks the parent to connect through. A DTM parent is chosen if it matches parentId,
            // or when parentId is empty the first parent in list order wins and its id is adopted;
            // an environment channel parent is chosen only when parentId is empty. For example,
            // with parents [channel C, DTM D] and no parentId, C is chosen.
            foreach (IDtmRuntimeTopologyNode parentNode in parentNodes)
            {
                if (parentNode is IDtmRuntimeDtmNode)
                {
                    if (string.IsNullOrEmpty(parentId))
                    {
                        node = parentNode;
                        parentId = ((ITopologyNode)parentNode).NodeID;
                        break;
                    }
                    if (parentId == ((ITopologyNode)parentNode).NodeID)
                    {
                        node = parentNode;
                        break;
                    }
                }
                else if (parentNode is IDtmRuntimeCommChannelNode)
                {
                    if (string.IsNullOrEmpty(parentId))
                    {
                        node = parentNode;
                        parentId = ((ITopologyNode)parentNode).NodeID;
                        break;
                    }
                }
            }
            // A chosen DTM parent that is offline or in error is brought online first with an
            // empty parentId, so the recursion climbs the ancestors, each picking its own first
            // parent, until one is already online or has no parent.
            if (!string.IsNullOrEmpty(parentId) && node is IDtmRuntimeDtmNode)
            {
                var dtmItem = dtms[parentId];
                var state = dtmItem.DTMState;
                if (state == DTMStateEnum.Offline || state == DTMStateEnum.Error)
                {
                    this.SetDtmOnline(connectMode, deviceCheckMode, parentId, string.Empty);
                }
            }
            // A root DTM, or a parentId matching no parent, gets no channel container; the
            // container manager then receives null.
            if (node != null)
            {
                // The container wraps the channel this DTM occupies under the chosen parent and is
                // handed on to the container manager.
                var channelId = currentNode.GetCommChannelID(parentId);
                communicationChannel = this.GetCommunicationChannel(node, dtmId, channelId);
            }

            this.GetDtmContainerManager().SetDtmOnline(dtmGuid, communicationChannel, connectMode, deviceCheckMode);
        }

        /// <inheritdoc />
        public void SetDtmOffline(string dtmId, bool forceFlag)
        {
            var dtmGuid = GuidConverter.StringToGuid(dtmId);

            var dtms = this.frameProject.DTMs;
            // Only active nodes; other ids throw InvalidOperationException.
            if (!this.AllNodes.Contains(dtmId))
            {
                throw new InvalidOperationException(FrameProjectResources.DTMContainerMng010);
            }

            var currentNode = this.AllNodes[dtmId];
            var childNodes = currentNode.ChildNodes;
            // Children go offline first, recursively, so leaves are disconnected before their
            // parents: for a chain G, D, S, calling this on G takes S offline, then D, then G.
            foreach (IDtmRuntimeTopologyNode childNode in childNodes)
            {
                var childDtmId = ((ITopologyNode)childNode).NodeID;
                this.SetDtmOffline(childDtmId, forceFlag);
            }

            this.GetDtmContainerManager().SetDtmOffline(dtmGuid, forceFlag);
        }
        #endregion

        /// <inheritdoc />
        public bool ValidateReplaceDtm(string dtmNodeId, ITypeInfoProvider newDtmInfo)
        {
            if (newDtmInfo == null)
            {
                throw new ArgumentNullException("newDtmInfo");
            }

            // Only active nodes can be replaced.
            if (!this.AllNodes.Contains(dtmNodeId))
            {
                throw new InvalidOperationException(FrameProjectResources.DTMContainerMng010);
            }

            var dtmRuntimeNode = (IDtmRuntimeTopologyNode)this.AllNodes[dtmNodeId];
            var runtimeList = this.frameProject.DTMs;
            // Type info of the DTM currently assigned to the node, compared with the new type.
            var runtimeListItem = runtimeList[((ITopologyNode)dtmRuntimeNode).NodeID];
            var currTypeInfo = runtimeListItem.DTMTypeInfo;
            try
            {
                // Memory optimization is switched off for the duration of the validation; the
                // finally block switches it back on even when validation throws.
                this.frameProject.DtmLifeTimeController.InternalDisableMemoryOptimization();
                string ignoredMessage;
                // The reason message is only used by ReplaceDtm and is dropped here.
                return this.ValidateReplaceDtmCore(dtmRuntimeNode, currTypeInfo, newDtmInfo, out ignoredMessage);
            }
            finally
            {
                this.frameProject.DtmLifeTimeController.InternalEnableMemoryOptimization();
            }
        }

        /// <inheritdoc />
        public void ReplaceDtm(string dtmNodeId, ITypeInfoProvider newDtmInfo)
        {
            if (newDtmInfo == null)
            {
                throw new ArgumentNullException("newDtmInfo");
            }

            if (!this.AllNodes.Contains(dtmNodeId))
            {
                throw new InvalidOperationException(FrameProjectResources.DTMContainerMng010);
            }

            var dtmRuntimeNode = (IDtmRuntimeTopologyNode)this.AllNodes[dtmNodeId];
            var runtimeList = this.frameProject.DTMs;
            var runtimeListItem = runtimeList[((ITopologyNode)dtmRuntimeNode).NodeID];
            var currTypeInfo = runtimeListItem.DTMTypeInfo;
            try
            {
                this.frameProject.DtmLifeTimeController.InternalDisableMemoryOptimization();
                string message;
                // Same validation as ValidateReplaceDtm, but a refusal throws
                // InvalidOperationException carrying the specific reason message.
                bool validationSucceeded = this.ValidateReplaceDtmCore(
                    dtmRuntimeNode, currTypeInfo, newDtmInfo, out message);
                if (!validationSucceeded)
                {
                    throw new InvalidOperationException(message);
                }
                // The type is swapped in the DTM list before any child is announced again.
                this.dtmList.ReplaceDtm(dtmNodeId, newDtmInfo);
                // Only when the new type has a higher FDT major version than the old one, each
                // child is validated again and announced to the replaced DTM's channel in order,
                // each with the previous child as predecessor: children [A, B] give A with no
                // predecessor, then B after A.
                if (newDtmInfo.SupportedFDTVersion.Major > currTypeInfo.SupportedFDTVersion.Major)
                {
                    string lastChildId = null;
                    for (int i = 0; i < ((ITopologyNode)dtmRuntimeNode).ChildNodes.Count(); i++)
                    {
                        var child = ((ITopologyNode)dtmRuntimeNode).ChildNodes[i];
                        var childNodeId = child.NodeID;
                        var parentNodeId = ((ITopologyNode)dtmRuntimeNode).NodeID;
                        // parentNodeId is non-null, so GetParentCommChannelId keeps it and only
                        // returns the channel the child occupies.
                        var parentCommunicationId = this.GetParentCommChannelId(childNodeId, ref parentNodeId);
                        this.ValidateAddDtmCore(childNodeId, parentNodeId, parentCommunicationId, lastChildId, false);
                        this.SendAddedEventAndPostAdd(childNodeId, parentNodeId, parentCommunicationId,
                                                      lastChildId, dtmRuntimeNode);
                        lastChildId = childNodeId;
                    }
                }
            }
            finally 
            {
                this.frameProject.DtmLifeTimeController.InternalEnableMemoryOptimization();
            }
        }
        #endregion

        /// <summary>
        /// Empties both node maps and the hidden id list; no other resources are released.
        /// </summary>
        internal void Dispose()
        {
            this.DisposeSafe(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Resolves each id against the active map, then the preliminary map, and keeps found nodes
        /// that pass the optional predicate (a null predicate keeps all of them). Ids without a
        /// node are skipped silently, while an id listed twice that resolves makes Dictionary.Add
        /// throw.
        /// </summary>
        public ITopologyNodeCollection CreateCollectionByNodeIds(
            IEnumerable<string> nodeIds,
            Predicate<IDtmRuntimeTopologyNode> conditionOnNodes = null)
        {
            var resultDict = new Dictionary<string, IDtmRuntimeTopologyNode>();

            foreach (var entry in nodeIds)
            {
                IDtmRuntimeTopologyNode node;
                bool isPreliminary;

                bool found = this.GetNode(entry, out node, out isPreliminary);

                if (found && ((conditionOnNodes != null && conditionOnNodes(node)) || conditionOnNodes == null))
                {
                    resultDict.Add(entry, node);
                }
            }

            return new TopologyNodeCollection(resultDict);
        }
      

        /// <summary>
        /// A still-preliminary imported node is just discarded; an active one goes through
        /// RemoveDTM with validation, so a busy DTM or a refusing parent makes the rollback throw.
        /// </summary>
        internal void RollbackImportedDtm(string dtmNodeId, string parentChannelId)
        {
            if (this.preliminaryNodesByIdDictionary.ContainsKey(dtmNodeId))
            {
                this.RemovePreliminaryDtmNode(dtmNodeId);
            }
            else
            {
                this.RemoveDTM(dtmNodeId, parentChannelId, true);
            }
        }

        /// <summary>
        /// Removes a node completely without validation or parent-channel notification: a
        /// preliminary node through RemovePreliminaryDtmNode, an active one by cutting links in
        /// both directions, leaving the root list if it is a root, and deleting its node data and
        /// map entry. Ids in neither map are ignored.
        /// </summary>
        internal void FinalRemoveDtm(string dtmNodeId)
        {
            if (this.preliminaryNodesByIdDictionary.ContainsKey(dtmNodeId))
            {
                this.RemovePreliminaryDtmNode(dtmNodeId);
            }
            else if (this.nodesByIdDictionary.ContainsKey(dtmNodeId))
            {
                var node = this.nodesByIdDictionary[dtmNodeId];
                RemoveChildRelationsFromParents(node);
                RemoveParentRelationsFromChildren(node);

                // NodeRemoved is raised here only for roots.
                if (this.GetRootNodeIds().Contains(dtmNodeId))
                {
                    this.frameProject.ProjectData.RootNodeIds.Remove(dtmNodeId);
                    this.frameProject.SaveEngineeringData();
                    this.events.OnNodeRemoved(this, dtmNodeId, null);
                }

                this.frameProject.ProjectData.RemoveTopologyNodeData(dtmNodeId);
                this.nodesByIdDictionary.Remove(((ITopologyNode)node).NodeID);
            }
        }

        /// <summary>
        /// Gets a container for the specified communication channel of the parent node.
        /// </summary>
        /// <param name="parentNode">The parent node.</param>
        /// <param name="dtmId">The id of the DTM whose parent communication channel should be handled.</param>
        /// <param name="commChannelId">The comm channel id, can be an empty string.</param>
        /// <returns>The CommChannelContainer.</returns>
        /// <remarks>
        /// <para>
        /// You are responsible to call Dispose after the container is used.
        /// </para>
        /// </remarks>
        public ICommChannelContainer GetCommunicationChannel(
            IDtmRuntimeTopologyNode parentNode, string dtmId, string commChannelId)
        {
            ICommChannelContainer commChannelContainer;
            // A DTM parent is loaded through a holder only long enough to create the container;
            // the holder is disposed when the using block ends.
            if (parentNode is IDtmRuntimeDtmNode)
            {
                using (var holder = this.GetDtmContainerManager().LoadDtmForGettingParent(((ITopologyNode)parentNode).SystemTag))
                {
                    commChannelContainer = this.IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>(true)
                        .CreateCommChannelContainer(holder.DtmContainer, commChannelId, GuidConverter.StringToGuid(dtmId));
                }
            }
            else
            {
                var parentAsCommChannelNode = parentNode as IDtmRuntimeCommChannelNode;
                if (parentAsCommChannelNode != null)
                {
                    MelmeNix.Runtime.Callbacks.IEnvironmentCommChannels communicationChannel;
                    // The environment channel API is chosen by the channel's FDT major version;
                    // the environment must implement the matching IEnvironmentFdt interface, and
                    // versions other than 1, 2 and 3 throw NotImplementedException.
                    switch (((ICommChannelNode)parentAsCommChannelNode).SupportedFdtMajorVersion)
                    {
                        case 1:
                            communicationChannel
                                = ((MelmeNix.Runtime.Callbacks.IEnvironmentFdt1)this.environment).EnvironmentCommChannelsFdt1;
                            break;

                        case 2:
                            communicationChannel
                                = ((MelmeNix.Runtime.Callbacks.IEnvironmentFdt2)this.environment).EnvironmentCommChannelsFdt2;
                            break;

                        case 3:
                            communicationChannel
                                = ((MelmeNix.Runtime.Callbacks.IEnvironmentFdt3)this.environment).EnvironmentCommChannelsFdt3;
                            break;

                        default:
                            throw new NotImplementedException();
                    }

                    return this.IocContainer.Resolve<IDtmRuntimeFactoryProjectScope>(true)
                        .CreateCommChannelContainer(communicationChannel, commChannelId, GuidConverter.StringToGuid(dtmId));
                }
                // A parent that is neither a DTM nor an environment channel node is not supported.
                throw new NotSupportedException("NodeType is not supported:" + parentNode.GetType().FullName);
            }
            return commChannelContainer;
        }

        /// <summary>
        /// Entry for callers that do not track UI updates during an import; the updated flag is
        /// discarded.
        /// </summary>
        internal IDtmRuntimeDtmNode AddDtmCore(AddDtmArguments dtmData)
        {
            // not assume care of AutoUpdateUi, so take the value true
            bool autoUpdateUi = true;
            return this.AddDtmCore(dtmData, ref autoUpdateUi);
        }

        /// <summary>
        /// Adds a DTM list entry to the topology in this order: argument and existence checks,
        /// write guard, loading parent and new DTM with delayed saving, optional fit and add
        /// validation, linking as root or child, optional parent notification, then flushing the
        /// delayed saves. A failed flush undoes the add. autoUpdateUi is passed to
        /// ActivatePreliminaryNode, which may clear it.
        /// </summary>
        internal IDtmRuntimeDtmNode AddDtmCore(AddDtmArguments dtmData, ref bool autoUpdateUi)
        {
            if (dtmData == null)
            {
                throw new ArgumentNullException("dtmData");
            }

            if (string.IsNullOrEmpty(dtmData.DtmNodeId))
            {
                throw new ArgumentException(
                    RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "dtmData.DtmNodeId");
            }

            // A parent without a channel id is rejected; here an empty channel id throws as well
            // as a null one.
            if (string.IsNullOrEmpty(dtmData.ParentChannelId) && !string.IsNullOrEmpty(dtmData.ParentNodeId))
            {
                throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidChannelId, "dtmData.ParentChannelId");
            }
            var newdtmId = GuidConverter.StringToGuid(dtmData.DtmNodeId);
            var parentId = GuidConverter.StringToGuid(dtmData.ParentNodeId);


            this.CheckDtmExistence(dtmData.DtmNodeId, "dtmData.DtmNodeId", false);
            // True only for an active environment channel parent; such a parent needs no DTM
            // loaded below.
            bool parentIsCommChannel = this.CheckDtmExistence(dtmData.ParentNodeId, "dtmData.ParentNodeId", true);

            // The predecessor is checked only when it is used; with AppendAtEnd it is replaced
            // anyway.
            if (!dtmData.AppendAtEnd)
            {
                this.CheckDtmExistence(dtmData.PredecessorNodeId, "dtmData.PredecessorNodeId", true);
            }

            this.CheckCommChannelExistence(dtmData.ParentNodeId, dtmData.ParentChannelId, "parentChannelId");
            this.AssertStrictMode();

            // Outside an import both flags stay false: the DTM is started and a missing DTM
            // installation fails the add.
            var notStartDtm = false;
            var succeedEvenDtmNotInstalled = false;
            if (dtmData.CurrentImportBehavior != null)
            {
                notStartDtm = dtmData.CurrentImportBehavior.NotStartDtm;
                succeedEvenDtmNotInstalled = dtmData.CurrentImportBehavior.SucceedEvenDtmNotInstalled;
            }

            var delaySaveOrderPersistence = false;
            DtmContainerHolder optimizedDtmContainer = null;
            DtmContainerHolder parentDtmContainer = null;
            // Created before the try; disposing it releases the delay-save requests started below,
            // and delaySaveOrderPersistence records whether finally still has to do that.
            var holder = new DtmDelaySaveRequestHolder(this.GetDtmContainerManager(), this, "NotifyAdded2");
            try
            {
                // The DTM must already be in the DTM list; the topology only links it.
                var dtmListItem = this.dtmList[dtmData.DtmNodeId];
                if (dtmListItem == null)
                {
                    throw new RuntimeFrameException(
                        null,RuntimeFrameResources.RuntimeFrameExceptionDtmIsNotInDtmList);
                }

                // Only a DTM parent is loaded; the container is kept until finally so delayed
                // saving covers it.
                if (!string.IsNullOrEmpty(dtmData.ParentNodeId) && !parentIsCommChannel)
                {
                    parentDtmContainer = this.GetDtmContainerManager().LoadDtmForGettingParent(parentId);
                }

                // use delay save during add to avoid multiple persistence on each child add
                holder.StartDelaySaveRequests(parentDtmContainer, true);

                // From here on, finally disposes the holder unless an explicit dispose below
                // succeeded.
                delaySaveOrderPersistence = true;
                // if not start dtm
                if (!notStartDtm)
                {
                    try
                    {
                        // Loading a DTM that is not installed fails the add unless the import
                        // behavior allows it; then no container is loaded and the validation below
                        // is skipped.
                        optimizedDtmContainer = this.GetDtmContainerManager().LoadDtm(newdtmId);
                        holder.StartDelaySaveRequests(optimizedDtmContainer, false);
                    }
                    catch (DTMNotInstalledException)
                    {
                        if (!succeedEvenDtmNotInstalled)
                        {
                            throw;
                        }
                    }

                    // Validation needs a loaded container; without one the add proceeds
                    // unvalidated.
                    var dtmContainer = this.GetDtmContainerManager().TryGetDtmContainer(newdtmId);
                    if (dtmContainer != null)
                    {
                        using (dtmContainer)
                        {
                            // Runs only when ValidateAdd is set and a parent is given: the fit
                            // check, then the parent channel's ValidateAddChild; each failure
                            // throws its own validation exception.
                            if (dtmData.ValidateAdd && !string.IsNullOrEmpty(dtmData.ParentNodeId))
                            {
                                bool validationSucceed = this.ValidateFitDTM(
                                    dtmListItem.DTMTypeInfo, dtmData.ParentNodeId);
                                if (!validationSucceed)
                                {
                                    throw new TopologyValidateFitException(this,
                                                                           dtmData.ParentNodeId,
                                                                           TopologyResources.Topology030);
                                }

                                validationSucceed = this.ValidateAddDtmCore(dtmData.DtmNodeId,
                                                                            dtmData.ParentNodeId,
                                                                            dtmData.ParentChannelId,
                                                                            dtmData.PredecessorNodeId,
                                                                            dtmData.AppendAtEnd);
                                if (!validationSucceed)
                                {
                                    throw new TopologyValidateAddException(
                                        this, dtmData.ParentNodeId, TopologyResources.Topology003);
                                }
                            }
                        }
                    }
                }

                // add to root
                if (string.IsNullOrEmpty(dtmData.ParentNodeId))
                {
                    // For a root, AppendAtEnd places the DTM relative to the current last root id,
                    // or passes a null predecessor when there are no roots.
                    var rootNodeIds = this.GetRootNodeIds();
                    if (dtmData.AppendAtEnd)
                    {
                        dtmData.PredecessorNodeId = rootNodeIds.LastOrDefault();
                    }

                    var dtmTreeNode = this.AddRootDtmCore(dtmData, ref autoUpdateUi);

                    // Flushing the delayed saves may fail; the new root is then removed completely
                    // and the exception rethrown. The flag is cleared only after a successful
                    // flush.
                    try
                    {
                        holder.Dispose();
                        delaySaveOrderPersistence = false;
                    }
                    catch (Exception)
                    {
                        this.FinalRemoveDtm(dtmData.DtmNodeId);
                        throw;
                    }

                    return dtmTreeNode;
                }

                //  add to parent channel within parent dtm
                IDtmRuntimeTopologyNode parentNode;
                bool parentIsPreliminary;
                // The parent may be active or preliminary; parentIsPreliminary decides below
                // whether the new node is activated and flushed.
                this.GetNode(dtmData.ParentNodeId, out parentNode, out parentIsPreliminary);
                if (parentNode == null)
                {
                    throw new DTMException(
                        this, dtmData.ParentNodeId, TopologyResources.Topology009);
                }

                // AppendAtEnd takes the last child id of the parent, across all its channels, as
                // the predecessor used for linking.
                if (dtmData.AppendAtEnd)
                {
                    dtmData.PredecessorNodeId
                        = parentNode.ChildNodeIDs?.LastOrDefault();
                }

                string parentChannelLabel = dtmData.ParentChannelId;
                // The label defaults to the channel id and is replaced by the label from the
                // parent DTM's channel infos when the DTM is started, the parent is in the DTM
                // list and a channel is named.
                if (!notStartDtm && !string.IsNullOrEmpty(dtmData.ParentNodeId)
                    && this.dtmList.Contains(dtmData.ParentNodeId)
                    && !String.IsNullOrEmpty(dtmData.ParentChannelId))
                {
                    try
                    {
                        var commInfos = this.GetDtmContainerManager().GetDtmChannelInfos(parentId);
                        var commInfo = commInfos.FirstOrDefault(i => i.Id == dtmData.ParentChannelId);
                        if (commInfo != null)
                        {
                            parentChannelLabel = commInfo.Label;
                        }
                    }
                    catch (DTMNotInstalledException)
                    {
                        if (!succeedEvenDtmNotInstalled)
                        {
                            throw;
                        }
                    }
                }

                // A separate predecessor for the parent notification: with AppendAtEnd, the last
                // child in the target channel, read before the new node is linked. For channel
                // children [A, B] this gives B; an empty channel gives null.
                var predecessorNodeId = dtmData.PredecessorNodeId;
                if (dtmData.AppendAtEnd)
                {
                    var parentChannelNode = ((ITopologyNode)parentNode).GetChildrenInChannel(dtmData.ParentChannelId);
                    predecessorNodeId = parentChannelNode?.LastOrDefault()?.NodeID;
                }

                var dtmNode = this.AddDtmCore(
                    parentNode, parentChannelLabel, parentIsPreliminary, dtmData, ref autoUpdateUi);

                // The parent channel is told only when InformParent is set and the DTM was
                // started; a missing installation is tolerated only when the import behavior
                // allows it.
                if (dtmData.InformParent && !notStartDtm)
                {
                    try
                    {
                        this.SendAddedEventAndPostAdd(dtmData.DtmNodeId, dtmData.ParentNodeId,
                                                      dtmData.ParentChannelId, predecessorNodeId,
                                                      parentNode);
                    }
                    catch (DTMNotInstalledException)
                    {
                        if (!succeedEvenDtmNotInstalled)
                        {
                            throw;
                        }
                    }
                }

                // Delayed saves are flushed here; if that fails the DTM is unlinked from its
                // parent and removed completely before rethrowing.
                try
                {
                    holder.Dispose();
                    delaySaveOrderPersistence = false;
                }
                catch (Exception)
                {
                    // The DTM must be removed.
                    this.RemoveExistingDTM(dtmNode, parentNode, dtmData.DtmNodeId, dtmData.ParentNodeId);
                    this.FinalRemoveDtm(dtmData.DtmNodeId);
                    throw;
                }

                // Sibling collection is best effort: any exception, including one from the cast to
                // IDtmContainerManagerFdt1Extra, is swallowed so the add still succeeds.
                try
                {
                    ((IDtmContainerManagerFdt1Extra)this.GetDtmContainerManager()).CollectUnusedSiblings(parentNode);
                }
                catch (Exception)
                {
                    // Do not interfere the operation
                }

                return dtmNode;
            }
            catch (InternalCancelException)
            {
                // Cancellation passes through unwrapped; any other failure is wrapped with
                // Topology004.
                throw;
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(
                    this, TopologyResources.Topology004, ex);
            }
            finally
            {
                // Disposes the holder if no explicit dispose succeeded, releases both loaded
                // containers and postpones DTM collection when the FDT1 manager is available.
                if (delaySaveOrderPersistence)
                {
                    holder.Dispose();
                }
                if (optimizedDtmContainer != null)
                {
                    optimizedDtmContainer.Dispose();
                }
                if (parentDtmContainer != null)
                {
                    parentDtmContainer.Dispose();
                }
                (this.GetDtmContainerManager().Fdt1 as IDtmContainerManagerFdt1)?.PostponeDtmCollection();
            }
        }

        /// <summary>
        /// Tells the parent's channel container that a child was added after the given predecessor.
        /// If the channel rejects it with TopologyValidateAddException, NodeRemoved is raised for
        /// listeners and the exception rethrown; the topology links already made are left as they
        /// are.
        /// </summary>
        private void SendAddedEventAndPostAdd(
            string dtmId, string parentId, string parentChannelId, string predecessorId,
            IDtmRuntimeTopologyNode dtmParentNode)
        {
            try
            {
                using (var parentChannel = this.GetCommunicationChannel(
                    dtmParentNode, dtmId, parentChannelId))
                {
                    parentChannel.OnChildAdded(GuidConverter.StringToGuid(dtmId), GuidConverter.StringToGuid(predecessorId));
                }
            }
            catch (TopologyValidateAddException)
            {
                this.events.OnNodeRemoved(this, dtmId, parentId);
                throw;
            }
        }

        /// <summary>
        /// Adds a preliminary dtm node, which is not used for runtime operation and not persisted for
        /// engineering.
        /// </summary>
        /// <param name="dtmId">The Id of the DTM to add.</param>
        /// <returns>The preliminary DTMTreeNode.</returns>
        public MelmeNix.DtmRuntime.IDtmRuntimeDtmNode AddPreliminaryDtmNode(string dtmId)
        {
            // Node data is created in the project right away, but the node stays out of the active
            // map, AllNodes and the root list until activated; adding the same id twice makes
            // Dictionary.Add throw.
            var data = this.frameProject.ProjectData.AddTopologyNodeData(dtmId);
            var node = new DtmTopologyNode(this, this, data);

            lock (objectLocker)
            {
                this.preliminaryNodesByIdDictionary.Add(dtmId, node);
            }

            return node;
        }

        /// <summary>
        /// Searches for the node identified by the node id.
        /// </summary>
        /// <param name="nodeId">The id of the node.</param>
        /// <returns>An instance of <see cref="DtmRuntime.IDtmRuntimeTopologyNode"/>.</returns>
        public MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode FindNode(Guid nodeId)
        {
            return this.FindNode(GuidConverter.GuidToString(nodeId));
        }

        /// <summary>
        /// Searches for the node identified by the node id.
        /// </summary>
        /// <param name="nodeId">The id of the node.</param>
        /// <returns>An instance of <see cref="DtmRuntime.IDtmRuntimeTopologyNode"/>.</returns>
        public MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode FindNode(string nodeId)
        {
            // Active map only: a preliminary node or unknown id gives null, and a null id makes
            // TryGetValue throw.
            lock (objectLocker)
            {
                MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode node;
                this.nodesByIdDictionary.TryGetValue(nodeId, out node);
                return node;
            }
        }

        /// <summary>
        /// Searches for the node identified by the node id. If not found the preliminary nodes are searched
        /// too.
        /// </summary>
        /// <param name="nodeId">The id of the node.</param>
        /// <returns>An instance of <see cref="DtmRuntime.IDtmRuntimeTopologyNode"/>.</returns>
        public MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode FindNodeWithPreliminary(string nodeId)
        {
            // A temporarily hidden DTM is reported as missing even when it exists.
            if (this.IsDtmHiddenTemporarily(nodeId))
            {
                return null;
            }

            IDtmRuntimeTopologyNode node;
            bool isPreliminary;
            this.GetNode(nodeId, out node, out isPreliminary);
            return node;
        }

        /// <summary>
        /// Hides a DTM temporarily until the returned object is disposed.
        /// </summary>
        /// <param name="dtmId">The id of the dtm to be hidden.</param>
        /// <returns>IDisposable.</returns>
        public IDisposable HideDtmTemporarily(Guid dtmId)
        {
            // The releaser hides the id in its constructor and reveals it in Dispose.
            return new HiddenDtmReleaser(this, dtmId);
        }

        /// <summary>
        /// Loads the nodes from the engineering data.
        /// </summary>
        /// <param name="progressPercentage">The current progress step, incremented for each node.</param>
        /// <param name="steps">The number of steps.</param>
        internal void LoadNodesEngineeringData(ref int progressPercentage, int steps)
        {
            var topologyNodesData = this.frameProject.ProjectData.TopologyData;
            // A project without topology data has nothing to load; progressPercentage is then left
            // unchanged.
            if (topologyNodesData.Length == 0) // node data does not exist
            {
                return;
            }

            // Each stored entry becomes a node in the active map; a repeated node id makes
            // Dictionary.Add throw.
            foreach (var nodeData in topologyNodesData)
            {
                    var node = this.CreateNode(nodeData);
                    lock (objectLocker)
                    {
                        this.nodesByIdDictionary.Add(((ITopologyNode)node).NodeID, node);
                    }

                    // Progress is computed from the counter before it is incremented: with
                    // progressPercentage 3 and steps 12 the event reports 25, and the counter
                    // becomes 4.
                    int progress = (int)(((double)progressPercentage / (double)steps) * 100);
                    progressPercentage++;
                    this.OnProgress(((ITopologyNode)node).NodeID, progress);
                }                
        }

        /// <summary>
        /// Initializes the active protocols of a <see cref="IDtmContainer"/>.
        /// </summary>
        /// <param name="dtmContainer">The <see cref="IDtmContainer"/> instance.</param>
        public void InitializeActiveProtocolsOfDtmContainer(MelmeNix.DtmRuntime.IDtmContainer dtmContainer)
        {
            // A container that already has active protocols is left as it is.
            if (dtmContainer.ActiveProtocols.Any())
            {
                return;
            }

            string currentDtmId = dtmContainer.DtmId;
            IDtmRuntimeTopologyNode node;
            // Only active nodes are considered; preliminary and unknown ids return without change.
            var found = this.nodesByIdDictionary.TryGetValue(currentDtmId, out node);
            if (!found)
            {
                return;
            }

            // Only the first parent is used; a root DTM gets no protocol initialization here.
            ITopologyNode parentNode = ((ITopologyNode)node).ParentNodes.FirstOrDefault();
            if (parentNode == null)
            {
                return;
            }

            string parentChannelId = ((ITopologyNode)node).GetCommChannelID(parentNode.NodeID);
            this.InitializeSupportedProtocolsWithFallback(currentDtmId, parentNode.NodeID, parentChannelId);
        }

        /// <summary>
        /// Returns the parent comm channel id for the current selected node.
        /// </summary>
        /// <param name="currentDtmId">The current dtm id.</param>
        /// <param name="parentDtmId">
        /// The current selected parent Id; will be overridden if set to <see langword="null"/>.
        /// </param>
        /// <returns>The communication channel id.</returns>
        public string GetParentCommChannelId(string currentDtmId, ref string parentDtmId)
        {
            string parentChannelId;
            if (string.IsNullOrEmpty(currentDtmId))
            {
                throw currentDtmId == null
                          ? new ArgumentNullException("currentDtmId")
                          : new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "currentDtmId");
            }
            // An empty parent id is refused; null is the value that asks for the first parent.
            if (parentDtmId == string.Empty)
            {
                throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionUseNullRef, TopologyResources.Topology028);
            }
            // Unknown ids throw from GetExistingNode; an environment channel node gives null.
            var dtmnode = this.GetExistingNode(currentDtmId) as IDtmRuntimeDtmNode;
            if (dtmnode == null)
            {
                return null;
            }

            // The first parent's id is written back through the ref parameter; a DTM without
            // parents gives null.
            if (parentDtmId == null)
            {
                var parents = dtmnode.ParentNodes;
                if (parents == null || !parents.Any())
                {
                    return null;
                }

                parentDtmId = parents[0].NodeID;
            }

            parentChannelId = dtmnode.GetCommChannelID(parentDtmId);

            return parentChannelId;
        }

        /// <summary>
        /// Gets the supported protocols of the comm channel specified by the parent dtmId and the comm
        /// channel id.
        /// </summary>
        /// <param name="parentDtmId">The parent dtm id.</param>
        /// <param name="commChannelId">The comm channel id.</param>
        /// <returns>List of supported protocols; null if the comm channel is not found.</returns>
        internal IReadOnlyCollection<BusProtocol> GetSupportedProtocolsOfCommChannel(
            string parentDtmId, string commChannelId)
        {
            var currentCommunicationChannelId = commChannelId;
            if (parentDtmId == null)
            {
                throw new ArgumentNullException(
                    "parentDtmId", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId);
            }

            if (parentDtmId.Length == 0)
            {
                throw new ArgumentException(
                    RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "parentDtmId");
            }

            var guidId = GuidConverter.StringToGuid(parentDtmId);
            // FindNode searches active nodes only, so a preliminary parent is handled as a DTM
            // below.
            var node = this.FindNode(parentDtmId);
            IReadOnlyCollection<BusProtocol> supportedProtocols;
            // An environment channel node answers with its own protocol list; commChannelId is not
            // used in that case.
            var channelNode = node as IDtmRuntimeCommChannelNode;
            if (channelNode != null)
            {
                supportedProtocols = ((ICommChannelNode)channelNode).SupportedProtocols;
            }
            else
            {
                if (currentCommunicationChannelId == null)
                {
                    throw new ArgumentNullException(
                        "commChannelId", RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId);
                }

                if (parentDtmId.Length == 0)
                {
                    throw new ArgumentException(
                        RuntimeFrameResources.ArgumentExceptionInvalidChannelId, "parentDtmId");
                }

                // A DTM parent is asked for its channel infos through the container manager; an
                // unknown channel id gives null.
                var channelInfos = this.GetDtmContainerManager().GetDtmChannelInfos(guidId);
                var commInfo = channelInfos.FirstOrDefault(i => i.Id == currentCommunicationChannelId);
                supportedProtocols = commInfo?.SupportedProtocols.ToArray();
            }
            return supportedProtocols;
        }

        /// <summary>
        /// Gets the matching protocols of the node to be added with the supported protocols of the
        /// parent channel.
        /// </summary>
        /// <param name="typeInfo">The type info of the node to be added.</param>
        /// <param name="parentNodeId">The parent node id.</param>
        /// <param name="parentChannelId">The parent channel id.</param>
        /// <returns>List of matching protocols.</returns>
        public IReadOnlyCollection<BusProtocol> GetMatchingProtocolsWithParentChannel(
            ITypeInfoProvider typeInfo, string parentNodeId, string parentChannelId)
        {
            var supportedProtocols
                  = this.GetSupportedProtocolsOfCommChannel(parentNodeId, parentChannelId);
            // Null means the channel was not found or has no list, which is reported as an
            // argument error.
            if (supportedProtocols == null)
            {
                throw new ArgumentException(TopologyResources.Topology028, "parentDtmId and parentChannelId ");
            }

            return this.GetPossibleProtocolsBetweenGwdtmAndDtm(typeInfo.RequiredProtocols, supportedProtocols);
        }

        /// <summary>
        /// Gets the matching protocols of two nodes by provided ID.
        /// </summary>
        /// <param name="dtmId">The Id of the DTM.</param>
        /// <param name="parentId">The parent Id.</param>
        /// <returns>The possible protocols.</returns>
        public IReadOnlyCollection<BusProtocol> GetMatchingProtocols(Guid dtmId, Guid parentId)
        {
            IDtmRuntimeTopologyNode firstNode;
            IDtmRuntimeTopologyNode secondNode;
            IDtmRuntimeTopologyNode parentNode;
            IDtmRuntimeTopologyNode childNode;
            bool isPreliminary;
            // When both nodes exist in either map and one is a direct parent of the other, the
            // match uses the actual channel between them; otherwise, including for ids that are
            // not nodes, it compares the two DTM types.
            if (this.GetNode(GuidConverter.GuidToString(dtmId), out firstNode, out isPreliminary)
                && this.GetNode(GuidConverter.GuidToString(parentId), out secondNode, out isPreliminary)
                && this.AuxGetOrderedParentChildPair(firstNode, secondNode, out parentNode, out childNode))
            {
                return this.AuxGetMatchingProtocols(parentNode, childNode);
            }

            var childTypeInfo = this.dtmList.GetTypeInfo(dtmId);
            var parentTypeInfo = this.dtmList.GetTypeInfo(parentId);
            return this.GetMatchingProtocolsOfTypes(childTypeInfo, parentTypeInfo);
        }

        /// <summary>
        /// Each parent forgets the node as a child and flushes; the node's own parent list is not
        /// touched.
        /// </summary>
        private static void RemoveChildRelationsFromParents(
            MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode node)
        {
            ITopologyNodeCollection parentNodes = ((ITopologyNode)node).ParentNodes;
            foreach (var parentNode in parentNodes)
            {
                MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode p
                    = (MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode)parentNode;
                p.RemoveChild(node);
                p.FlushData();
            }
        }

        /// <summary>
        /// Each child forgets the node as a parent and flushes; the node's own child list is not
        /// touched.
        /// </summary>
        private static void RemoveParentRelationsFromChildren(
            MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode node)
        {
            ITopologyNodeCollection childNodes = ((ITopologyNode)node).ChildNodes;
            foreach (var childNode in childNodes)
            {
                MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode c
                    = (MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode)childNode;
                c.RemoveParent(node);
                c.FlushData();
            }
        }

        /// <summary>
        /// Keeps the required protocols whose id appears among the supported ones; null on either
        /// side gives an empty result.
        /// </summary>
        private IReadOnlyCollection<BusProtocol> GetPossibleProtocolsBetweenGwdtmAndDtm(
            IReadOnlyCollection<BusProtocol> dtmRequiredProtocols,
            IReadOnlyCollection<BusProtocol> gwCommChannelSupportedProtocols)
        {
            if (dtmRequiredProtocols == null || gwCommChannelSupportedProtocols == null)
            {
                return Array.Empty<BusProtocol>();
            }

            // selected by protocol guid
            var matchingProtocols = dtmRequiredProtocols.Where(
                required => gwCommChannelSupportedProtocols.Any(
                    supported => supported.ProtocolId == required.ProtocolId)).ToList();

            // With HART Basic/FSK interoperability on and no direct match, a DTM requiring HART
            // Basic is paired with a channel offering HART FSK, or the reverse, and the result
            // lists the DTM's HART entries followed by the channel's. For example, required [HART
            // Basic] against supported [HART FSK] gives [HART Basic, HART FSK]; any other
            // combination gives an empty list.
            if (BaseAspects.HartBasicAndFskInteroperabilityEnabled && !matchingProtocols.Any())
            {
                var operationMode = new List<BusProtocol>();

                // Check if there is Hart Basic and Hart FSK
                if (dtmRequiredProtocols.Any(HartOperations.IsHartBasic) &&
                    gwCommChannelSupportedProtocols.Any(HartOperations.IsHartFsk))
                {
                    // Required protocols of the DTM which are Hart Basic
                    operationMode.AddRange(dtmRequiredProtocols.Where(HartOperations.IsHartBasic));

                    // Supported protocols of the channel which are Hart FSK
                    operationMode.AddRange(
                        gwCommChannelSupportedProtocols.Where(HartOperations.IsHartFsk));
                }
                else if (dtmRequiredProtocols.Any(HartOperations.IsHartFsk) &&
                         gwCommChannelSupportedProtocols.Any(HartOperations.IsHartBasic))
                {
                    // Required protocols of the DTM which are Hart FSK
                    operationMode.AddRange(dtmRequiredProtocols.Where(HartOperations.IsHartFsk));

                    // Supported protocols of the channel which are Hart Basic
                    operationMode.AddRange(
                        gwCommChannelSupportedProtocols.Where(HartOperations.IsHartBasic));
                }

                matchingProtocols = operationMode;
            }

            return matchingProtocols;
        }

        /// <summary>
        /// Comma-separated protocol ids for log text; null gives an empty string.
        /// </summary>
        private static string GetProtocolIds(IReadOnlyCollection<BusProtocol> protocols)
        {
            if (protocols == null)
            {
                return string.Empty;
            }

            return String.Join(",", protocols.Select(x => GuidConverter.GuidToString(x.ProtocolId)).ToArray());
        }

        /// <summary>
        /// Finds which node is the direct parent of the other: if A lists B among its parents, B is
        /// parent and A child; otherwise the reverse is tried; unrelated nodes return false with
        /// both outputs null.
        /// </summary>
        private bool AuxGetOrderedParentChildPair(
            MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode nodeA,
            MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode nodeB,
            out MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode parentNode,
            out MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode childNode)
        {
            if (nodeA.ParentNodeIDs.Contains(((ITopologyNode)nodeB).NodeID))
            {
                parentNode = nodeB;
                childNode = nodeA;
                return true;
            }

            if (nodeB.ParentNodeIDs.Contains(((ITopologyNode)nodeA).NodeID))
            {
                parentNode = nodeA;
                childNode = nodeB;
                return true;
            }

            parentNode = null;
            childNode = null;
            return false;
        }

        /// <summary>
        /// Uses the channel the child occupies under the parent and the child's type info looked up
        /// by its SystemTag, then matches against that channel's supported protocols.
        /// </summary>
        private IReadOnlyCollection<BusProtocol> AuxGetMatchingProtocols(
            MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode parentNode,
            MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode childNode)
        {
            var parentChannelId = ((ITopologyNode)childNode).GetCommChannelID(((ITopologyNode)parentNode).NodeID);

            var childTypeInfoProvider = this.frameProject.RuntimeDtmList.GetTypeInfo(((ITopologyNode)childNode).SystemTag);
            return this.GetMatchingProtocolsWithParentChannel(
                childTypeInfoProvider, ((ITopologyNode)parentNode).NodeID, parentChannelId);
        }

        /// <summary>
        /// Matches the parent type's supported protocols with the child type's required ones; if
        /// nothing matches and HART interoperability is on, parent-supported entries that
        /// HartOperations.IsMatch pairs with any required entry are kept.
        /// </summary>
        private IReadOnlyCollection<BusProtocol> AuxGetMatchingProtocols(
            ITypeInfoProvider parentTypeInfo, ITypeInfoProvider childTypeInfo)
        {
            IReadOnlyCollection<BusProtocol> matches = Fdt3DatatypeHelper.GetMatches(
                parentTypeInfo.SupportedProtocols, childTypeInfo.RequiredProtocols);
            if (BaseAspects.HartBasicAndFskInteroperabilityEnabled && !matches.Any())
            {
                matches = parentTypeInfo.SupportedProtocols.Where(
                    supported => childTypeInfo.RequiredProtocols.Any(
                        required => HartOperations.IsMatch(supported, required))).ToList();
            }

            return matches;
        }

        /// <summary>
        /// Decides which type acts as parent by comparing DTM levels: when they differ, the type
        /// with the lower level takes the parent role. With equal levels only a gateway child is
        /// matched, first its supported protocols against the parent's required ones and, if that
        /// is empty, the reverse; any other equal-level pair gives no match.
        /// </summary>
        private IReadOnlyCollection<BusProtocol> GetMatchingProtocolsOfTypes(
            ITypeInfoProvider childTypeInfo, ITypeInfoProvider parentTypeInfo)
        {
            var childLevel = Fdt3DatatypeHelper.ToDtmLevel(childTypeInfo.DTMType);
            var parentLevel = Fdt3DatatypeHelper.ToDtmLevel(parentTypeInfo.DTMType);
            if (childLevel > parentLevel)
            {
                return this.AuxGetMatchingProtocols(parentTypeInfo, childTypeInfo);
            }

            if (parentLevel > childLevel)
            {
                return this.AuxGetMatchingProtocols(childTypeInfo, parentTypeInfo);
            }

            if (childTypeInfo.DTMType == Fdt.Dtm.DtmCategory.Gateway)
            {
                var request = Fdt3DatatypeHelper.GetMatches(
                    childTypeInfo.SupportedProtocols, parentTypeInfo.RequiredProtocols);
                return request.Count > 0
                           ? request
                           : Fdt3DatatypeHelper.GetMatches(
                               parentTypeInfo.SupportedProtocols, childTypeInfo.RequiredProtocols);
            }

            return Array.Empty<BusProtocol>();
        }

        /// <summary>
        /// Unknown parent ids throw from GetExistingNode; the supported list comes from the channel
        /// node itself or from the parent DTM's type info.
        /// </summary>
        private IReadOnlyCollection<BusProtocol> GetMatchingProtocolsWithParent(
            ITypeInfoProvider typeInfo, string parentNodeId)
        {
            var parentNode = this.GetExistingNode(parentNodeId);
            IReadOnlyCollection<BusProtocol> supportedProtocols;
            var channelNode = parentNode as IDtmRuntimeCommChannelNode;
            if (channelNode != null)
            {
                supportedProtocols = ((ICommChannelNode)channelNode).SupportedProtocols;
            }
            else
            {
                var parentListItem = this.dtmList[parentNodeId];
                supportedProtocols = parentListItem.DTMTypeInfo.SupportedProtocols;
            }

            var requiredProtocols = typeInfo.RequiredProtocols;
            return this.GetPossibleProtocolsBetweenGwdtmAndDtm(requiredProtocols, supportedProtocols);
        }

        #region not-API-Methods

        /// <summary>
        /// Refreshes the stored data before reading its type; environment channel data becomes a
        /// CommChannelNode, DTM data a DtmTopologyNode, and any other type gives null.
        /// </summary>
        private MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode CreateNode(MelmeNix.DtmRuntime.Data.ITopologyNodeData data)
        {
            data.Refresh();
            switch (data.Type)
            {
                case MelmeNix.DtmRuntime.Data.TopologyNodeType.EnvironmentCommChannel:
                    var channelData = (ITopologyChannelNodeData)data;
                    return new CommChannelNode(this, this, data, channelData.ChannelId);

                case MelmeNix.DtmRuntime.Data.TopologyNodeType.Dtm:
                    return new DtmTopologyNode(this, this, data);
            }

            return null;
        }

        /// <summary>
        /// Links the DTM under the parent, then activates, notifies and flushes depending on which
        /// of the two nodes are preliminary.
        /// </summary>
        private MelmeNix.DtmRuntime.IDtmRuntimeDtmNode AddDtmCore(
            MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode
            parentNode, string parentChannelLabel, bool parentIsPreliminary, AddDtmArguments data, ref bool autoUpdateUi)
        {
            MelmeNix.DtmRuntime.IDtmRuntimeDtmNode node;
            bool isPreliminary;
            lock (this.objectLocker)
            {
                IDtmRuntimeTopologyNode dtmNode;
                // The DTM node is looked up in either map and linked both ways under the lock;
                // AddChild gets PredecessorNodeId as position reference and AddParent records the
                // channel id and label.
                this.GetNode(data.DtmNodeId, out dtmNode, out isPreliminary);
                node = (MelmeNix.DtmRuntime.IDtmRuntimeDtmNode)dtmNode;
                parentNode.AddChild(node, data.PredecessorNodeId);
                node.AddParent(parentNode, data.ParentChannelId, parentChannelLabel);
            }

            // Three cases: a preliminary DTM under an active parent is promoted with its
            // preliminary subtree; a preliminary DTM under a preliminary parent stays preliminary
            // until that parent is activated, which activates its children; an active DTM raises
            // NodeAdded and gets its protocols initialized directly.
            if (isPreliminary)
            {
                if (!parentIsPreliminary)
                {
                    this.ActivatePreliminaryNode(data.DtmNodeId, data.ParentNodeId, data.ImportArguments?.DtmNode,
                                                 data.CurrentImportBehavior, data.ImportArguments?.OverallArguments,
                                                 data.ImportArguments?.ImportedNodes?.GetSnapshot(), ref autoUpdateUi);
                }
            }
            else
            {
                this.events.OnNodeAdded(this, data.DtmNodeId, data.ParentNodeId);
                this.InitializeSupportedProtocolsWithFallback(
                    data.DtmNodeId, data.ParentNodeId, data.ParentChannelId);
            }
            // The bus address instance for this parent and channel is set in each of these cases,
            // provided the DTM container is loaded.
            this.InitializeBusAddress(data.DtmNodeId, data.ParentNodeId, data.ParentChannelId);

            // Nothing is flushed while the parent is preliminary. isPreliminary still holds the
            // state before activation, so a just-promoted node is not flushed here;
            // ActivatePreliminaryNode flushes it itself.
            if (!parentIsPreliminary)
            {
                parentNode.FlushData();
                if (!isPreliminary)
                {
                    node.FlushData();
                }

                this.UpdateSetSystemGuiLabel(data.DtmNodeId, data.CurrentImportBehavior);
            }

            return node;
        }

        /// <summary>
        /// Moves a preliminary node to the active nodes, initializes its protocols, notifies listeners and
        /// activates its preliminary children.
        /// </summary>
        /// <param name="nodeId">The id of the preliminary node.</param>
        /// <param name="parentNodeId">The id of the parent node, <see langword="null"/> for a root node.</param>
        /// <param name="exportedDtm">The exported DTM if importing, otherwise <see langword="null"/>.</param>
        /// <param name="currentImportBehavior">Current specific import behavior.</param>
        /// <param name="overallImportArguments">Overall import arguments, not <see langword="null"/> during
        /// an import.</param>
        /// <param name="importedNodes">The imported nodes.</param>
        /// <param name="autoUpdateUi">Whether the import information is passed on; updated by the import.</param>
        private void ActivatePreliminaryNode(
            string nodeId, string parentNodeId, Fdt.Frame.ImportExport.DtmNode exportedDtm,
            ImportBehavior currentImportBehavior, ImportOverallArguments overallImportArguments,
            IList<ImportedDtmNodeInfo> importedNodes, ref bool autoUpdateUi)
        {
            IDtmRuntimeTopologyNode node;
            lock (this.objectLocker)
            {
                // Moved from the preliminary to the active map under the lock; an id missing from
                // the preliminary map makes the indexer throw KeyNotFoundException.
                node = this.preliminaryNodesByIdDictionary[nodeId];
                this.preliminaryNodesByIdDictionary.Remove(nodeId);
                this.nodesByIdDictionary.Add(nodeId, node);
            }
            (node as TopologyNodeBase)?.FlushData();

            // Protocols are initialized only for a node with a parent whose DTM is to be started;
            // a missing installation is tolerated only when the import behavior allows it.
            if (!string.IsNullOrEmpty(parentNodeId))
            {
                string parentChannelId = ((ITopologyNode)node).GetCommChannelID(parentNodeId);
                if (currentImportBehavior?.NotStartDtm != true)
                {
                    try
                    {
                        this.InitializeSupportedProtocolsWithFallback(nodeId, parentNodeId, parentChannelId);
                    }
                    catch (DTMNotInstalledException)
                    {
                        if (currentImportBehavior?.SucceedEvenDtmNotInstalled != true)
                        {
                            throw;
                        }
                    }
                }
            }

            // Looked up again after the move, so topologyNode is the node just activated.
            var topologyNode = this.nodesByIdDictionary.ContainsKey(nodeId) ? this.nodesByIdDictionary[nodeId] : null;
            var dtmInfo = this.dtmList.ContainsKey(nodeId) ? this.dtmList[nodeId] : null;
            // During an import, while autoUpdateUi is still true, the overall import arguments are
            // told about this node and their answer becomes the new autoUpdateUi. Once false it
            // stays false for the rest of this subtree, because the flag is shared by ref and only
            // re-evaluated while true.
            if (autoUpdateUi && exportedDtm != null && overallImportArguments != null && topologyNode != null
                && dtmInfo != null)
            {
                autoUpdateUi = overallImportArguments.InformNodeImported(exportedDtm, topologyNode, dtmInfo);
            }

            // NodeAdded is raised for every node outside an import, and during an import only
            // while autoUpdateUi is true.
            var noOverallImportArgs = overallImportArguments == null;
            var informedImport = overallImportArguments != null && autoUpdateUi;
            if (noOverallImportArgs || informedImport)
            {
                this.events.OnNodeAdded(this, nodeId, parentNodeId);
            }

            // Children still in the preliminary map are activated recursively with this node as
            // parent and their own exported data; active children are left alone.
            foreach (ITopologyNode childNode in ((ITopologyNode)node).ChildNodes)
            {
                if (this.preliminaryNodesByIdDictionary.ContainsKey(childNode.NodeID))
                {
                    var childExportedDtm = GetExportedDtmNodeById(childNode.NodeID, importedNodes);
                    this.ActivatePreliminaryNode(
                        childNode.NodeID, nodeId, childExportedDtm, currentImportBehavior,
                        overallImportArguments, importedNodes, ref autoUpdateUi);
                }
            }
        }

        /// <summary>
        /// Finds the imported entry whose DTM id equals dtmId ignoring case; blank ids, a null list
        /// or no match give null.
        /// </summary>
        private static Fdt.Frame.ImportExport.DtmNode GetExportedDtmNodeById(
            string dtmId, IList<ImportedDtmNodeInfo> importedNodes)
        {
            if (string.IsNullOrWhiteSpace(dtmId) || importedNodes == null)
            {
                return null;
            }

            var nodeInfo = importedNodes.FirstOrDefault(
                i => string.Equals(dtmId, i.DtmId, StringComparison.OrdinalIgnoreCase));
            return nodeInfo?.ImportData;
        }
        #endregion
        #endregion

        #region Private helper methods

        /// <summary>
        /// Determines for the specified arguments whether it is allowed to assign a DTM to a given
        /// parent.
        /// </summary>
        /// <param name="currentDtmId">The unique identifier of the DTM which has to be assigned.</param>
        /// <param name="channelHostId">
        /// The unique identifier of the parent node to which the DTM shall be assigned. Could be
        /// an empty string or <see langword="null"/> if the DTM is not assigned to a parent.
        /// </param>
        /// <param name="parentChannelId">
        /// The unique identifier of the parent channel to which the DTM shall be assigned.
        /// </param>
        /// <param name="predecessorId">
        /// The unique identifier of the predecessor child at the parent. Could be an empty string or
        /// <see langword="null"/>.
        /// </param>
        /// <param name="appendAtEnd">
        /// If <see langword="true"/> and no predecessor is given, the last child of the channel is taken as
        /// predecessor.
        /// </param>
        /// <returns>
        /// <see langword="true"/> if it is allowed to assign the DTM, otherwise <see langword="false"/>.
        /// </returns>
        private bool ValidateAddDtmCore(string currentDtmId, string channelHostId, string parentChannelId,
                                        string predecessorId, bool appendAtEnd)
        {
            // Fit check first; for a non-root placement the parent channel container must then
            // report a supported protocol and accept the child after the predecessor from
            // GetPredecessor. Any exception, including one for an unknown id, is wrapped with
            // Topology003.
            try
            {
                var currentDtmGuid = GuidConverter.StringToGuid(currentDtmId);
                // Type information comes from the DTM list entry; AddDtmCore and ReplaceDtm call
                // this method as well as ValidateAddDTM.
                var dtmListItem = this.dtmList[currentDtmGuid];
                ITypeInfoProvider typeInfo = dtmListItem.DTMTypeInfo;
                bool validateFit = this.ValidateFitDTM(typeInfo, channelHostId);
                if (!validateFit)
                {
                    return false;
                }

                // fit succeeded
                if (string.IsNullOrEmpty(channelHostId))
                {
                    return true;
                }

                // we have a channel host to check
                var channelHostNode = this.GetExistingNode(channelHostId);
                using (var parentCommunicationChannel = this.GetCommunicationChannel(
                    channelHostNode, currentDtmId, parentChannelId))
                {
                    // A channel without a supported protocol refuses the child and logs an error
                    // without asking the channel.
                    if (!parentCommunicationChannel.HasSupportedProtocol)
                    {
                        this.LogEvent(LogEventTypeEnum.Error, RuntimeFrameResources
                            .DtmTopologyValidateAddFdt12xDtmToFdt2DtmParentHasNoSupportedProtocols);
                        return false;
                    }

                    var predecessorGuid = this.GetPredecessor(predecessorId, channelHostNode, parentChannelId, appendAtEnd);
                    return parentCommunicationChannel.ValidateAddChild(currentDtmGuid, predecessorGuid);
                }
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, TopologyResources.Topology003, ex);
            }
        }

        /// <summary>
        /// An explicit predecessor id is converted and used as is. Otherwise, with appendAtEnd and
        /// a non-empty channel, the last child's SystemTag is used: for channel children [A, B, C]
        /// that is C. Any other case gives Guid.Empty.
        /// </summary>
        private Guid GetPredecessor(
            string predecessorId, IDtmRuntimeTopologyNode channelHostNode,
            string parentChannelId, bool appendAtEnd)
        {
            if (!string.IsNullOrEmpty(predecessorId))
            {
                return GuidConverter.StringToGuid(predecessorId);
            }

            // get child id from channel host node and parent channel id
            var children = ((ITopologyNode)channelHostNode).GetChildrenInChannel(parentChannelId);
            if (appendAtEnd && children != null && children.Any())
            {
                var childCount = children.Count();
                return children[childCount - 1].SystemTag;
            }
            return Guid.Empty;
        }

        /// <summary>
        /// Moves a DTM by removing it from its current parent, parking it in the preliminary map
        /// and adding it again at the destination; if the re-add fails, it is added back at its
        /// recorded original position.
        /// </summary>
        private void MoveDtmCore(
            string currentDtmId, string parentNodeId, string destParentNodeId, string destParentChannelId,
            string destPredecessorNodeId, bool doValidation, bool appendAtEnd)
        {
            if (string.IsNullOrEmpty(currentDtmId))
            {
                throw currentDtmId == null
                          ? new ArgumentNullException(
                                "currentDtmId", RuntimeFrameResources.ArgumentNullExceptionInvalidDtmId)
                          : new ArgumentException(
                                RuntimeFrameResources.ArgumentExceptionInvalidDtmId, "currentDtmId");
            }

            // A destination parent needs a destination channel; null and empty channel ids throw
            // different exceptions.
            if (string.IsNullOrEmpty(destParentChannelId) && !string.IsNullOrEmpty(destParentNodeId))
            {
                throw destParentChannelId == null
                          ? new ArgumentNullException(
                                "destParentChannelId", RuntimeFrameResources.ArgumentNullExceptionInvalidChannelId)
                          : new ArgumentException(
                                RuntimeFrameResources.ArgumentExceptionInvalidChannelId, "destParentChannelId");
            }

            this.CheckDtmExistence(currentDtmId, "currentDtmId", false);
            this.CheckDtmExistence(parentNodeId, "parentNodeId", true);
            this.CheckDtmHasCommChannel(currentDtmId, parentNodeId, "parentNodeId");
            this.CheckDtmExistence(destParentNodeId, "destParentNodeId", true);
            // A destination predecessor is checked only when it is used, that is, appendAtEnd is
            // false and an id is given.
            if (!appendAtEnd && !string.IsNullOrEmpty(destPredecessorNodeId))
            {
                this.CheckDtmExistence(destPredecessorNodeId, "destPredecessorNodeId", true);
                this.CheckDtmHasCommChannel(destPredecessorNodeId, destParentNodeId, "destParentNodeId");
            }
            this.AssertStrictMode();

            var currentDtm = (IDtmRuntimeDtmNode)this.nodesByIdDictionary[currentDtmId];

            // If the DTM stays in the same channel, check whether its position changes at all.
            if (destParentNodeId == parentNodeId && !string.IsNullOrEmpty(parentNodeId)
                && destParentChannelId == currentDtm.GetCommChannelID(parentNodeId))
            {
                var destDtm = this.nodesByIdDictionary[destParentNodeId];
                ITopologyNodeCollection children = ((ITopologyNode)destDtm).GetChildrenInChannel(destParentChannelId);

                // A channel holding at most this DTM has no order to change, so nothing is done.
                if (children.Count() <= 1)
                {
                    return;
                }

                // No-op cases: with appendAtEnd the DTM is already last; otherwise it is first and
                // no predecessor is requested, or the requested predecessor already precedes it.
                // For children [A, B, C], moving B with predecessor A or moving C to the end
                // returns here.
                int position = children.IndexOf(currentDtmId);
                if (appendAtEnd)
                {
                    if (position == children.Count() - 1)
                    {
                        return;
                    }
                }
                else if (position == 0)
                {
                    if (string.IsNullOrEmpty(destPredecessorNodeId))
                    {
                        return;
                    }
                }
                else if (children[position - 1].NodeID == destPredecessorNodeId)
                {
                    return;
                }
            }

            // Original channel and predecessor are recorded for the restore path below.
            string srcParentChannelId = null;
            string srcPredecessorId = null;
            try
            {
                // memorize the original position
                if (!string.IsNullOrEmpty(parentNodeId))
                {
                    IDtmRuntimeTopologyNode origParent;
                    bool isPreliminary;
                    this.GetNode(parentNodeId, out origParent, out isPreliminary);
                    srcParentChannelId = currentDtm.GetCommChannelID(parentNodeId);
                    if (origParent == null)
                    {
                        throw new DTMException(this, parentNodeId, TopologyResources.Topology009);
                    }
                    var origParentChannelNode = ((ITopologyNode)origParent).GetChildrenInChannel(srcParentChannelId);
                    if (origParentChannelNode == null || !origParentChannelNode.Any())
                    {
                        throw new DTMException(
                            this, parentNodeId, TopologyResources.Topology036);
                    }

                    // If dtm to move is not the first dtm, get the id of the node preceding it.
                    if (origParentChannelNode.Count() > 1 && (origParentChannelNode[0] != origParentChannelNode[currentDtmId]))
                    {
                        // The preceding sibling in the original channel becomes the restore
                        // predecessor: for [A, B, C] moving C records B; a first child keeps null.
                        srcPredecessorId = origParentChannelNode[origParentChannelNode.IndexOf(currentDtmId) - 1].NodeID;
                    }
                }

                // Full removal with the caller's validation choice and parent notification;
                // afterwards the node moves from the active to the preliminary map, so AddDtmCore
                // finds it as preliminary and activates it at the destination.
                this.RemoveDTM(currentDtmId, parentNodeId, doValidation, true);
                lock (this.objectLocker)
                {
                    this.nodesByIdDictionary.Remove(currentDtmId);
                    this.preliminaryNodesByIdDictionary.Add(currentDtmId, currentDtm);
                }
            }
            catch (Exception ex)
            {
                // A failure before or during removal is wrapped with Topology006 and nothing is
                // restored.
                throw RuntimeFrameException.GetCausalException(this, TopologyResources.Topology006, ex);
            }

            try
            {
                // add dtm at new position
                var dtmData = new AddDtmArguments(
                    currentDtmId, destParentNodeId, destParentChannelId, destPredecessorNodeId,
                    doValidation, true, appendAtEnd, null, null);
                this.AddDtmCore(dtmData);
                // NodeMoved carries the source and destination parent and channel, after the
                // remove and add steps have raised their own NodeRemoved and NodeAdded events.
                this.events.OnNodeMoved(
                    this, currentDtmId, parentNodeId, srcParentChannelId, destParentNodeId,
                    destParentChannelId);

                this.UpdateSetSystemGuiLabel(currentDtmId, dtmData.CurrentImportBehavior);
            }
            catch (Exception ex)
            {
                // restore original position
                var restoreDtmData =
                    new AddDtmArguments(
                        currentDtmId, parentNodeId, srcParentChannelId, srcPredecessorId, doValidation, true,
                        appendAtEnd, null, null);

                // Restore re-adds at the original parent, channel and predecessor, then the
                // original failure is rethrown wrapped with Topology006.
                this.AddDtmCore(restoreDtmData);
                throw RuntimeFrameException.GetCausalException(this, TopologyResources.Topology006, ex);
            }
        }

        /// <summary>
        /// Removes a preliminary DTM node.
        /// </summary>
        /// <param name="dtmId">The node to be removed.</param>
        internal void RemovePreliminaryDtmNode(string dtmId)
        {
            // Discards a preliminary node: unknown ids are ignored; DTM parents drop it as a child
            // while environment channel parents are not touched; its node data is deleted; after
            // the lock its children are removed from the DTM list.
            MelmeNix.DtmRuntime.IDtmRuntimeDtmNode dtmNode;
            lock (this.objectLocker)
            {
                if (!this.preliminaryNodesByIdDictionary.ContainsKey(dtmId))
                {
                    return;
                }

                dtmNode = (MelmeNix.DtmRuntime.IDtmRuntimeDtmNode)this.preliminaryNodesByIdDictionary[dtmId];
                this.preliminaryNodesByIdDictionary.Remove(dtmId);

                foreach (ITopologyNode parentNode in dtmNode.ParentNodes)
                {
                    var activeParentNode = parentNode as MelmeNix.DtmRuntime.IDtmRuntimeDtmNode;
                    if (activeParentNode != null)
                    {
                        MelmeNix.DtmRuntime.IDtmRuntimeDtmNode parentDtmNode = activeParentNode;
                        parentDtmNode.RemoveChild(dtmNode);
                    }
                }

                this.frameProject.ProjectData.RemoveTopologyNodeData(dtmId);
            }

            foreach (ITopologyNode childNode in dtmNode.ChildNodes)
            {
                this.dtmList.RemoveDTM(childNode.NodeID, true);
            }
        }

        /// <summary>
        /// Removes a root from the root id list only: the node, its data and its links stay; the
        /// project is saved and NodeRemoved is raised with no parent.
        /// </summary>
        private void RemoveSingleDTM(string dtmId)
        {
            this.frameProject.ProjectData.RootNodeIds.Remove(dtmId);
            this.frameProject.SaveEngineeringData();
            this.events.OnNodeRemoved(this, dtmId, null);
        }

        /// <summary>
        /// Cuts the parent–child link in both directions, flushes both nodes and raises NodeRemoved
        /// with the parent id; the node itself stays in the active map.
        /// </summary>
        private void RemoveExistingDTM(
            MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode
            dtmNode, MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode parentNode,
            string dtmId, string parentId)
        {
            parentNode.RemoveChild(dtmNode);
            dtmNode.RemoveParent(parentNode);
            parentNode.FlushData();
            dtmNode.FlushData();
            this.events.OnNodeRemoved(this, dtmId, parentId);
        }

        /// <summary>
        /// Adds a DTM to the root nodes of the tree.
        /// </summary>
        /// <param name="data">Contains the dtmId to add and predecessorId, the id of the DTM to be
        /// appended after.</param>
        /// <param name="autoUpdateUi">Whether the import information is passed on; updated by the import.</param>
        /// <returns>The newly added node.</returns>
        private MelmeNix.DtmRuntime.IDtmRuntimeDtmNode AddRootDtmCore(AddDtmArguments data, ref bool autoUpdateUi)
        {
            // The node must exist in either map, else ArgumentOutOfRangeException. A preliminary
            // node is promoted with its preliminary subtree and an active one just raises
            // NodeAdded; then its id is inserted into the root list relative to PredecessorNodeId
            // and the project saved.
            IDtmRuntimeTopologyNode node;
            bool isPreliminary;
            bool found = this.GetNode(data.DtmNodeId, out node, out isPreliminary);

            if (!found)
            {
                throw new ArgumentOutOfRangeException("data.DtmNodeId");
            }

            if (isPreliminary)
            {
                this.ActivatePreliminaryNode(
                    data.DtmNodeId, null, data.ImportArguments?.DtmNode, data.CurrentImportBehavior,
                    data.ImportArguments?.OverallArguments, data.ImportArguments?.ImportedNodes?.GetSnapshot(),
                    ref autoUpdateUi);
            }
            else
            {
                this.events.OnNodeAdded(this, data.DtmNodeId, null);
            }

            this.frameProject.ProjectData.RootNodeIds.Insert(data.DtmNodeId, data.PredecessorNodeId);
            this.frameProject.SaveEngineeringData();

            this.UpdateSetSystemGuiLabel(data.DtmNodeId, data.CurrentImportBehavior);
            return node as MelmeNix.DtmRuntime.IDtmRuntimeDtmNode;
        }

        /// <summary>
        /// Repositions a DTM with no parent in the root list.
        /// </summary>
        /// <param name="dtmId">The node to be moved.</param>
        /// <param name="posNodeId">The position of the new root node in the list.</param>
        private void RepositionSingleDTM(string dtmId, string posNodeId)
        {
            // Only the root list change is under the lock; a new default ImportBehavior is passed
            // to the label update.
            lock (this.objectLocker)
            {
                this.frameProject.ProjectData.RootNodeIds.Reposition(dtmId, posNodeId);
            }

            this.frameProject.SaveEngineeringData();
            var importBehavior = new ImportBehavior();
            this.UpdateSetSystemGuiLabel(dtmId, importBehavior);
        }

        /// <summary>
        /// Repositions a DTM that is not a root node.
        /// </summary>
        /// <param name="dtmNodeId">The id of the node to be moved.</param>
        /// <param name="parent">The parent node.</param>
        /// <param name="posNodeId">The id of the node, which serves as positional reference.</param>
        /// <param name="parentIsPreliminary">If <see langword="false" />, the parent is persisted.</param>
        private void RepositionExistingDTM(
            string dtmNodeId, MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode
            parent, string posNodeId, bool parentIsPreliminary)
        {
            // The child is detached and re-attached with posNodeId as position reference; its
            // parent link is untouched. A preliminary parent is neither flushed nor relabelled.
            lock (this.objectLocker)
            {
                var child = this.GetExistingNode(dtmNodeId);
                parent.RemoveChild(child);
                parent.AddChild(child, posNodeId);
            }

            if (!parentIsPreliminary)
            {
                parent.FlushData();
                this.UpdateSetSystemGuiLabel(dtmNodeId, null);
            }
        }

        /// <summary>
        /// Activates the supported protocols of the dtm. If no active protocols could be initialized, the
        /// protocols matching the supported protocols of the parent communication channel are activated.
        /// </summary>
        /// <param name="dtmId">The Id of the dtm.</param>
        /// <param name="parentId">The Id of the parent.</param>
        /// <param name="parentChannelId">The Id of parent channel.</param>
        private void InitializeSupportedProtocolsWithFallback(
            string dtmId, string parentId, string parentChannelId)
        {
            // Nothing happens when the DTM container is not loaded.
            var dtmContainer = this.GetDtmContainerManager().TryGetDtmContainer(GuidConverter.StringToGuid(dtmId));
            if (dtmContainer == null)
            {
                return;
            }

            using (dtmContainer)
            {
                var dtm = dtmContainer.DtmContainer;

                // When the DTM cannot set its own active protocols, they are taken from the
                // overlap between its required protocols and the parent channel's supported ones.
                // The filter keeps only entries whose id is among the required protocols, so
                // channel-side entries added by the HART fallback remain only if a required
                // protocol shares their id.
                var protocolsActivated = dtm.InitializeActiveProtocols();
                if (!protocolsActivated)
                {
                    var supportedCommunicationProtocols
                          = this.GetSupportedProtocolsOfCommChannel(parentId, parentChannelId);
                    var requiredProtocols = dtm.DtmDeviceTypeInfo.RequiredProtocols;
                    var intersection
                          = this.GetPossibleProtocolsBetweenGwdtmAndDtm(requiredProtocols,
                                                                        supportedCommunicationProtocols);

                    var result = intersection.Where(prot =>
                        {
                            return requiredProtocols.Any(req => req.ProtocolId == prot.ProtocolId);
                        }).ToArray();
                    dtm.ActiveProtocols = result;
                    protocolsActivated = result.Length != 0;

                    // An empty overlap leaves an empty protocol list and logs a warning listing
                    // both sets of protocol ids.
                    if (!protocolsActivated)
                    {
                        string logMessage
                            = "The supported protocols of DTM device type '"
                            + dtm.DtmDeviceTypeInfo.Name + "' (ID: " + dtm.DtmId + ") with following protocols '"
                            + GetProtocolIds(requiredProtocols) + "' is fallbacked to communication channel with id '"
                            + parentChannelId +
                            "' with supported protocols: '" + GetProtocolIds(supportedCommunicationProtocols) + "'.";
                        dtm.LogDtmEvent(LogEventTypeEnum.Warning, logMessage);
                    }
                }

                // The bus address is initialized only when some protocol is active.
                if (protocolsActivated)
                {
                    dtm.InitializeBusAddressAfterLoad();
                }
            }
        }

        /// <summary>
        /// Sets the active bus address instance for this parent and channel and disposes the holder
        /// afterwards; nothing happens when the container is not loaded.
        /// </summary>
        private void InitializeBusAddress(string dtmId, string parentId, string parentChannelId)
        {
            var dtmContainer = this.GetDtmContainerManager().TryGetDtmContainer(GuidConverter.StringToGuid(dtmId));
            if (dtmContainer == null)
            {
                return;
            }

            using (dtmContainer)
            {
                dtmContainer.DtmContainer.SetActiveBusAddressInstance(parentId, parentChannelId);
            }
        }

        /// <summary>
        /// Resolves the manager on first use and caches it in the field; later calls reuse the
        /// cached instance.
        /// </summary>
        private MelmeNix.DtmRuntime.IDtmContainerManager GetDtmContainerManager()
        {
            return this.dtmContainerManager
                ?? (this.dtmContainerManager
                    = this.IocContainer.Resolve<MelmeNix.DtmRuntime.IDtmContainerManager>(true));
        }

        /// <summary>
        /// Returns the Clone of the project's root id list, used for membership tests and for
        /// iterating the roots.
        /// </summary>
        private IList<string> GetRootNodeIds()
        {
            var rootNodeIds = this.frameProject.ProjectData.RootNodeIds.Clone();
            return rootNodeIds;
        }

        /// <summary>
        /// Clears both node maps and the hidden id list under the lock; disposing false does
        /// nothing.
        /// </summary>
        private void DisposeSafe(bool disposing)
        {
            if (disposing)
            {
                lock (this.objectLocker)
                {
                    this.nodesByIdDictionary.Clear();
                    this.preliminaryNodesByIdDictionary.Clear();
                    this.hiddenNodesList.Clear();
                }
            }
        }

        /// <summary>
        /// Raises a reading progress event for the node through the topology events.
        /// </summary>
        private void OnProgress(string dtmId, int progress)
        {
            ProgressEventArgs args = new ProgressEventArgs(ProgressEventArgs.ProgressType.Reading, progress, dtmId, true);
            this.events.OnProgress(this, args);
        }

        /// <summary>
        /// Asks the container manager to set the DTM's system GUI label; skipped for ids not in the
        /// DTM list and for imports that do not start DTMs.
        /// </summary>
        private void UpdateSetSystemGuiLabel(string dtmId, ImportBehavior currentImportArgs)
        {
            if (!this.dtmList.ContainsKey(dtmId))
            {
                return;
            }

            if (currentImportArgs != null && currentImportArgs.NotStartDtm)
            {
                return;
            }

            var dtmGuiId = GuidConverter.StringToGuid(dtmId);
            this.GetDtmContainerManager().SetSystemGuiLabel(dtmGuiId);
        }

        private bool IsDtmBusy(string dtmId)
        {
            return this.GetDtmContainerManager().IsDtmBusy(GuidConverter.StringToGuid(dtmId));
        }

        /// <summary>
        /// Looks in the active map first, then the preliminary one, under the lock. isPreliminary
        /// is true only for a preliminary hit; on a miss node is null and the result false.
        /// </summary>
        private bool GetNode(
            string nodeId, out MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode node,
            out bool isPreliminary)
        {
            bool found = false;
            isPreliminary = false;
            lock (this.objectLocker)
            {
                if (this.nodesByIdDictionary.TryGetValue(nodeId, out node))
                {
                    found = true;
                }
                else if (this.preliminaryNodesByIdDictionary.TryGetValue(nodeId, out node))
                {
                    found = true;
                    isPreliminary = true;
                }
            }
            return found;
        }

        /// <summary>
        /// Like GetNode, but throws ArgumentOutOfRangeException for an id in neither map.
        /// </summary>
        private MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode GetExistingNode(string nodeId)
        {
            MelmeNix.DtmRuntime.IDtmRuntimeTopologyNode node;
            bool isPreliminary;
            bool nodeFound = this.GetNode(nodeId, out node, out isPreliminary);
            if (!nodeFound)
            {
                throw new ArgumentOutOfRangeException("nodeId");
            }

            return node;
        }

        /// <summary>
        /// Empty node ids need no channel. An active environment channel node must have exactly
        /// this channel id. An active DTM node, or any preliminary node, must offer the channel in
        /// its DTM channel infos; a lookup failure and a missing channel both throw
        /// ArgumentException with Topology028. An id in neither map throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        private void CheckCommChannelExistence(string nodeId, string channelId, string paramName)
        {
            if (string.IsNullOrEmpty(nodeId))
            {
                return;
            }

            bool channelFound;
            lock (this.objectLocker)
            {
                if (!this.preliminaryNodesByIdDictionary.ContainsKey(nodeId))
                {
                    if (!this.nodesByIdDictionary.ContainsKey(nodeId))
                    {
                        throw new ArgumentOutOfRangeException(paramName);
                    }

                    var channelNode = this.nodesByIdDictionary[nodeId] as IDtmRuntimeCommChannelNode;
                    if (channelNode != null)
                    {
                        if (((ICommChannelNode)channelNode).ChannelID != channelId)
                        {
                            throw new ArgumentException(TopologyResources.Topology032, paramName);
                        }

                        return;
                    }
                }
            }

            try
            {
                // new Guid throws for a string that is not a GUID, and the catch turns that into
                // the same argument error.
                var channelInfos = this.frameProject.DtmContainerManager.GetDtmChannelInfos(new Guid(nodeId));
                channelFound = channelInfos.Any(i => i.Id == channelId);
            }
            catch (Exception)
            {
                throw new ArgumentException(TopologyResources.Topology028, paramName);
            }

            if (!channelFound)
            {
                throw new ArgumentException(TopologyResources.Topology028, paramName);
            }
        }

        /// <summary>
        /// Empty parent: the DTM must be a root. Otherwise the active DTM must list parentId among
        /// its parents, else Topology029 is thrown; a DTM missing from the active map raises
        /// KeyNotFoundException, which is swallowed so the check passes.
        /// </summary>
        private void CheckDtmHasCommChannel(string dtmId, string parentId, string paramName)
        {
            if (string.IsNullOrEmpty(parentId))
            {
                if (!this.GetRootNodeIds().Contains(dtmId))
                {
                    throw new ArgumentException(TopologyResources.Topology029, paramName);
                }

                return;
            }

            try
            {
                var node = this.nodesByIdDictionary[dtmId];
                var parentNodes = ((ITopologyNode)node).ParentNodes;
                if (!parentNodes.Contains(parentId))
                {
                    throw new ArgumentException(TopologyResources.Topology029, paramName);
                }
            }
            catch (KeyNotFoundException)
            {
            }
        }

        /// <summary>
        /// Checks the active map only; preliminary nodes count as missing.
        /// </summary>
        private void CheckNodeExistence(string nodeId, string paramName)
        {
            bool nodeExists = this.nodesByIdDictionary.ContainsKey(nodeId);
            if (!nodeExists)
            {
                throw new ArgumentOutOfRangeException(paramName);
            }
        }

        /// <summary>
        /// Checks that the node exists as DTM or, if allowed, as topology node.
        /// </summary>
        /// <returns><see langword="true"/> if the node is an environment communication channel.</returns>
        private bool CheckDtmExistence(string nodeId, string paramName, bool allowCommChannel)
        {
            // Empty ids pass with false, meaning root or no node. With allowCommChannel, an active
            // environment channel node returns true without consulting the DTM list and an id in
            // neither map throws; in the remaining cases the id must be in the DTM list, else
            // ArgumentOutOfRangeException.
            if (string.IsNullOrEmpty(nodeId))
            {
                return false;
            }

            if (allowCommChannel)
            {
                lock (this.objectLocker)
                {
                    if (!this.preliminaryNodesByIdDictionary.ContainsKey(nodeId))
                    {
                        if (!this.nodesByIdDictionary.ContainsKey(nodeId))
                        {
                            throw new ArgumentOutOfRangeException(paramName);
                        }

                        var node = this.nodesByIdDictionary[nodeId];
                        if (node is IDtmRuntimeCommChannelNode)
                        {
                            return true;
                        }
                    }
                }
            }

            if (!this.dtmList.Contains(nodeId))
            {
                throw new ArgumentOutOfRangeException(paramName);
            }

            return false;
        }

        /// <summary>
        /// An empty id stands for the whole topology and is refused if any root is an environment
        /// channel node; a given id is refused if it is an active environment channel node.
        /// </summary>
        private void CheckExportSupported(string nodeId)
        {
            bool isEnvironmentCommChannel = false;
            if (string.IsNullOrEmpty(nodeId))
            {
                if (this.RootNodes.OfType<IDtmRuntimeCommChannelNode>().Any())
                {
                    isEnvironmentCommChannel = true;
                }
            }
            else if (this.nodesByIdDictionary.ContainsKey(nodeId))
            {
                var node = this.nodesByIdDictionary[nodeId];
                if (node is IDtmRuntimeCommChannelNode)
                {
                    isEnvironmentCommChannel = true;
                }
            }

            if (isEnvironmentCommChannel)
            {
                throw new RuntimeFrameException(
                    this, RuntimeFrameResources.RuntimeFrameExceptionExportNotSupportEnvCommChannel);
            }
        }

        /// <summary>
        /// Called by the add, remove, move and reposition paths after their argument checks: a
        /// read-only project throws InvalidDataAccessModeException with Topology013.
        /// </summary>
        private void AssertStrictMode()
        {
            if (this.frameProject.DataAccessMode == DataAccessModeEnum.ReadOnly)
            {
                throw new InvalidDataAccessModeException(this, TopologyResources.Topology013);
            }
        }

        /// <summary>
        /// DTM nodes log through the project's DTM log; environment channel nodes get a log event
        /// built here with the channel caption as label; other node types log nothing. Unknown ids
        /// throw from GetExistingNode.
        /// </summary>
        internal void LogTopologyNodeEvent(string nodeId, LogEventTypeEnum logEventType, string logMessage)
        {
            var node = this.GetExistingNode(nodeId);
            if (node is MelmeNix.DtmRuntime.IDtmRuntimeDtmNode)
            {
                this.frameProject.LogDtmEvent(nodeId, logEventType, logMessage);
                return;
            }
            MelmeNix.DtmRuntime.IDtmRuntimeCommChannelNode channelNode
                = node as MelmeNix.DtmRuntime.IDtmRuntimeCommChannelNode;
            if (channelNode != null)
            {
                LogEvent logEvent = new LogEvent();
                logEvent.Type = logEventType;
                logEvent.Source = InternalModuleInfo.ModuleName;
                logEvent.DtmId = ((ITopologyNode)channelNode).NodeID;
                logEvent.DtmSystemGuiLabel = ((ICommChannelNode)channelNode).ChannelCaption;
                logEvent.Message = logMessage;
                this.LogEvent(logEvent);
            }
        }

        /// <summary>
        /// Compares by Guid, so ids that convert to the same Guid count as the same hidden DTM.
        /// </summary>
        private bool IsDtmHiddenTemporarily(string nodeId)
        {
            lock (this.objectLocker)
            {
                var dtmId = GuidConverter.StringToGuid(nodeId);
                return this.hiddenNodesList.Contains(dtmId);
            }
        }

        /// <summary>
        /// Adds the id once; hiding an already hidden id has no effect.
        /// </summary>
        private void HideTemporarily(Guid dtmId)
        {
            lock (this.objectLocker)
            {
                if (!this.hiddenNodesList.Contains(dtmId))
                {
                    this.hiddenNodesList.Add(dtmId);
                }
            }
        }

        /// <summary>
        /// Removes the id if present, so a second reveal changes nothing.
        /// </summary>
        private void RevealTemporarily(Guid dtmId)
        {
            lock (this.objectLocker)
            {
                if (this.hiddenNodesList.Contains(dtmId))
                {
                    this.hiddenNodesList.Remove(dtmId);
                }
            }
        }

        #region Replace Dtm

        /// <summary>
        /// Checks in order and stops at the first failure, returning its message: same DTM
        /// category, overlapping supported and required protocols, dataset format compatibility
        /// through the interop manager, acceptance by each parent's channel, and availability of
        /// the channels the current children use.
        /// </summary>
        private bool ValidateReplaceDtmCore(
            IDtmRuntimeTopologyNode topoNode, ITypeInfoProvider oldDtmInfo, ITypeInfoProvider newDtmInfo,
            out string message)
        {
            if (!ValidateReplaceOnFdtVersions(oldDtmInfo, newDtmInfo, out message))
            {
                return false;
            }

            if (!ValidateReplaceOnProtocols(oldDtmInfo, newDtmInfo, out message))
            {
                return false;
            }

            var interopManager = this.IocContainer.Resolve<IDtmInteropManager>(true);

            if (!interopManager.ValidateReplaceOnDatasetFormat(
                oldDtmInfo, newDtmInfo, out message))
            {
                return false;
            }

            if (((ITopologyNode)topoNode).ParentNodes.Any(parent => !this.ValidateReplaceOfFirstChild(
                topoNode, (IDtmRuntimeTopologyNode)parent, newDtmInfo)))
            {
                message = TopologyResources.Topology037;
                return false;
            }

            if (!this.ValidateReplaceOfFollowUpSiblings(topoNode, ((ITopologyNode)topoNode).ChildNodes, newDtmInfo))
            {
                message = TopologyResources.Topology043;
                return false;
            }

            message = string.Empty;
            return true;
        }

        /// <summary>
        /// Compares only the DTM category of the old and new type; a different category fails with
        /// Topology044.
        /// </summary>
        private static bool ValidateReplaceOnFdtVersions(
            ITypeInfoProvider oldDtmInfo, ITypeInfoProvider newDtmInfo, out string message)
        {
            if (newDtmInfo.DTMType != oldDtmInfo.DTMType)
            {
                message = TopologyResources.Topology044;
                return false;
            }

            message = string.Empty;
            return true;
        }

        #region Protocol validation

        /// <summary>
        /// Supported lists are compared first, failing with Topology045, then required lists,
        /// failing with Topology046.
        /// </summary>
        private bool ValidateReplaceOnProtocols(
            ITypeInfoProvider oldTypeInfo, ITypeInfoProvider newTypeInfo, out string message)
        {
            // supported
            if (!this.ValidateReplaceOnProtocols(oldTypeInfo.SupportedProtocols, newTypeInfo.SupportedProtocols))
            {
                message = TopologyResources.Topology045;
                return false;
            }

            // required
            if (!this.ValidateReplaceOnProtocols(oldTypeInfo.RequiredProtocols, newTypeInfo.RequiredProtocols))
            {
                message = TopologyResources.Topology046;
                return false;
            }

            message = string.Empty;
            return true;
        }

        /// <summary>
        /// Two empty or null lists are compatible; otherwise at least one protocol must match by id
        /// or through the HART fallback. For example, old [P1] and new [] fail, while old [P1, P2]
        /// and new [P2] pass.
        /// </summary>
        private bool ValidateReplaceOnProtocols(
            IReadOnlyCollection<BusProtocol> oldTypeProtocols, IReadOnlyCollection<BusProtocol> newTypeProtocols)
        {
            if ((oldTypeProtocols == null || oldTypeProtocols.Count == 0)
                && (newTypeProtocols == null || newTypeProtocols.Count == 0))
            {
                // both no protocols
                return true;
            }

            var intersectedProtocols = this.GetPossibleProtocolsBetweenGwdtmAndDtm(
                oldTypeProtocols, newTypeProtocols);
            return intersectedProtocols.Count != 0;
        }

        /// <summary>
        /// Checks whether the parent's channel accepts the new type: a type requiring no protocols
        /// fails, and the channel's supported protocols must share an id with the required ones, or
        /// match under the HART fallback when it is enabled. A parent DTM that is not installed
        /// counts as accepting; a channel not found or without protocols fails.
        /// </summary>
        private bool ValidateReplaceOfFirstChild(
            IDtmRuntimeTopologyNode dtmNode, IDtmRuntimeTopologyNode parentNode,
            ITypeInfoProvider newTypeInfo)
        {
            // required
            var dtmCommunicationProtocols = newTypeInfo?.RequiredProtocols;
            if (dtmCommunicationProtocols == null || !dtmCommunicationProtocols.Any())
            {
                // dtm requires no protocols
                return false;
            }

            // supported
            string parentChannelId = ((ITopologyNode)dtmNode).GetCommChannelID(((ITopologyNode)parentNode).NodeID);

            var parentDtmListItem = this.dtmList[((ITopologyNode)parentNode).NodeID];

            try
            {
                // The parent DTM is opened through its DTM list entry, and the proxy is disposed
                // after its channel infos are read.
                using (var dtmProxy = parentDtmListItem.OpenDTM())
                {
                    var parentChannelInfo = dtmProxy.CommChannelInfos?.FirstOrDefault(
                        channelInfo => channelInfo.Id == parentChannelId);
                    var parentSupportedCommunicationProtocols = parentChannelInfo?.SupportedProtocols;
                    if (parentSupportedCommunicationProtocols != null
                        && parentSupportedCommunicationProtocols.Any())
                    {
                        var validatedAtLeastOneProtocol = parentSupportedCommunicationProtocols.Any(
                            i => dtmCommunicationProtocols.Any(
                                 j => j.ProtocolId == i.ProtocolId));
                        if (BaseAspects.HartBasicAndFskInteroperabilityEnabled && !validatedAtLeastOneProtocol)
                        {
                            validatedAtLeastOneProtocol = HartOperations.IsMatch(
                                parentSupportedCommunicationProtocols, dtmCommunicationProtocols);
                        }
                        return validatedAtLeastOneProtocol;
                    }
                }
            }
            catch (DTMNotInstalledException)
            {
                // edge case: DTM not installed
                return true;
            }

            // parent comm channel supports no protocols
            return false;
        }

        /// <summary>
        /// Called with the DTM being replaced as parentNode and its children: collects the distinct
        /// channel ids the children occupy under it, for example channels X, X, Y give [X, Y], and
        /// requires the new type, opened as a standalone proxy, to offer each of them. No children
        /// pass, and a DTMException while reading channel infos counts as success.
        /// </summary>
        private bool ValidateReplaceOfFollowUpSiblings(
            IDtmRuntimeTopologyNode parentNode,
            ITopologyNodeCollection childrenWithFormerFirstChildren,
            ITypeInfoProvider newTypeInfo)
        {
            if (!childrenWithFormerFirstChildren.Any())
            {
                return true;
            }

            // collect relevant channels
            var channelIds = new List<string>();
            foreach (ITopologyNode childNode in childrenWithFormerFirstChildren)
            {
                var channelId = childNode.GetCommChannelID(((ITopologyNode)parentNode).NodeID);
                if (!channelIds.Contains(channelId))
                {
                    channelIds.Add(channelId);
                }
            }

            // check that the new DTM type provides all these channels
            var allChannelsSupportedProtocols = this.dtmList.RunWithStandaloneDtmProxy<bool>(
                newTypeInfo,
                dtmProxy =>
                  {
                      try
                      {
                          var channelInfos = dtmProxy.CommChannelInfos;
                          return channelIds.All(channelId => channelInfos.Any(i => i.Id == channelId));
                      }
                      catch (DTMException)
                      {
                          return true;
                      }
                  });
            return allChannelsSupportedProtocols;
        }
        #endregion

        #endregion

        #endregion

        /// <summary>
        /// Scope object for HideDtmTemporarily: hides the id on construction and reveals it on
        /// Dispose; since the hidden list holds each id once, nested releasers for one id end the
        /// hiding at the first Dispose.
        /// </summary>
        private sealed class HiddenDtmReleaser : IDisposable
        {
            private readonly DtmTopology topology;
            private readonly Guid dtmId;

            public HiddenDtmReleaser(DtmTopology topology, Guid dtmId)
            {
                this.topology = topology;
                this.dtmId = dtmId;
                this.topology.HideTemporarily(this.dtmId);
            }

            public void Dispose()
            {
                this.topology.RevealTemporarily(this.dtmId);
            }
        }
    }
}
