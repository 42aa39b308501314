using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using System.Xml;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt1;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// Callback manager for the the DTM topology delegation.
    /// </summary>
    /// <remarks>
    /// FDT 1.2.2 defines the <see cref="CreateChild"/> operation
    /// by searching the target DTMs in the <c>fdtCreateInfo</c> 
    /// using <c>fdtDTMList</c>:
    /// <para>
    /// The container finds the device types in the DTM Catalog Service 
    /// that exactly match the XML specified in the <c>fdtCreateInfo</c>.
    /// </para>
    /// <para>
    /// This can lead to a problemmatic situation when two DTM versions
    /// of the same type exist in the catalog. Using this approach this
    /// operation would instantiate the first one in the list.
    /// </para>
    /// <para>
    /// To resolve this issue this aspect class overwrites the existing
    /// default implementation using topology callbacks and loads the
    /// DTM with the same version which is specified in the <c>fdtCreateInfo</c>.
    /// </para>
    /// </remarks>
    internal class DtmTopologyCallbackManager : BaseAspectsFdt1
    {
        #region private fields

        // Parts of the DTM/BTM info list documents (FDT 1.2 DTMInfoListSchema / BtmInfoListSchema).
        private const int CONST_DEFAULT_STRING_SIZE = 4096;
        private const string XML_DECLARATION = "<?xml version=\"1.0\"?><FDT";
        private const string BLANK_STRING = " ";
        private const string ROOT_TAG_FDT_DTM_INFO_LIST = "x-schema:DTMInfoListSchema.xml";
        private const string ENDING_ROOT_TAG_FDT_DTM_INFO_LIST = "</DtmInfoList></FDT>";
        private const string ROOT_TAG_FDT_BTM_INFO_LIST = "x-schema:BtmInfoListSchema.xml";
        private const string ENDING_ROOT_TAG_FDT_BTM_INFO_LIST = "</BtmInfoList></FDT>";
        private const string ROOT_TAG_FDT_DTM_INFO = "x-schema:DTMInformationSchema.xml";
        private const string ROOT_TAG_DTM_INFO = "<dtmInfo:DtmInfo>";
        private const string ENDING_TAG_DTM_INFO = "</dtmInfo:DtmInfo>";
        private const string XML_ELEMENT_INFO = "dtmInfo";
        private const string XML_ELEMENT_INFO_ENDING = "dtmInfo:";
        private const string XML_ELEMENT_BTM_INFO = "btm";
        private const string XML_ELEMENT_BTM_INFO_ENDING = "btm:";
        private const string SETTING_FEATURE_ONLY_CREATE_VENDOR_DTM = @"configuration/appSettings/settings/add[@key = ""Feature_OnlyCreateVendorDtm""]";

        /// <summary>
        /// The project is the source of the DTM list and topology; both are captured once here, so
        /// a project whose lists are replaced later is not seen by this manager.
        /// </summary>
        private readonly IDtmRuntimeProject projectInstance;
        private readonly IDTMList dtmList;
        private readonly IDtmRuntimeTopology dtmTopology;

        #endregion

        #region public methodes and properties

        /// <summary>
        /// Constructor for the <see cref="DtmTopologyCallbackManager"/> class.
        /// </summary>
        /// <param name="aspects">The aspects collection for this frame session</param>
        /// <param name="project">The project instance</param>
        public DtmTopologyCallbackManager(IBaseAspects aspects, IDtmRuntimeProject project) : base(aspects)
        {
            projectInstance = project;
            dtmList = projectInstance.DTMs;
            dtmTopology = projectInstance.RuntimeTopology;
        }

        #endregion

        #region internal methodes and properties

        /// <summary>
        /// Creates a new DTM in the project from the FDT-Catalog using XML parameters specified by a channel path.
        /// </summary>
        /// <param name="parentNode">The node ID of the parent node.</param>
        /// <param name="dtmLocation">This parameter can be used to specify additional XML data.
        /// The string can be converted into a valid XML fragment by prepending the fields with the &lt;Parameter&gt; tag.
        /// This parameter can be null.</param>
        /// <returns>Returns the node ID of the newly created DTM</returns>
        internal virtual string CreateChild(string parentNode, string dtmLocation)
        {
            // extract the node ID from the channel path as
            // the node which will be the parent of the new node
            string nextListNode = this.GetNodeIdFromDtmLocation(dtmLocation);
            // A location whose first path part is missing or not in the topology yields null, and
            // nothing is added to the list or the topology.
            if (nextListNode == null)
            {
                return null;
            }

            // extract the communication channel from the channel path
            string commChannelID = XmlFunctions.RetrievePartFromChannelPath(dtmLocation, 1);

            // find the registered device type info whose specifier matches exactly
            using (ICatalogProxy catalog = this.projectInstance.GetCatalogProxy())
            {
                // Only the first catalog entry whose specifier matches is instantiated; later
                // matches are never reached because the loop returns.
                foreach (IDeviceTypeInfoEntry typeInfo in catalog.AllDeviceTypeInfos)
                {
                    string newDtmInfoXml = typeInfo.FDTXml;
                    // The parent node argument is compared as the DTM specification XML, so it
                    // must parse as DTMInfo or BTMInfo; otherwise CreateDtmSpecifier throws before
                    // any DTM is added.
                    if (!DtmSpecifierEqualsDtmInfo(parentNode, newDtmInfoXml))
                    {
                        continue;
                    }

                    ITypeInfoProvider typeProvider = this.IocContainer.Resolve<IDtmRuntimeFactoryFrameScope>(true).CreateTypeInfoProvider(typeInfo);
                    // The list item is added before the topology node; if the topology insert
                    // throws, the list entry is removed again so no orphan DTM stays in the list.
                    IDTMListItem listItem = this.dtmList.AddDtm(typeProvider);
                    IDTMTopologyNode newTopologyNode;
                    try
                    {
                        newTopologyNode = this.dtmTopology.AddDTM(listItem.DTMID, nextListNode, commChannelID, true);
                    }
                    catch
                    {
                        this.dtmList.RemoveDTM(listItem.DTMID, true);
                        throw;
                    }

                    // node id of new child node is the created node ID
                    return newTopologyNode.NodeID;
                }
            }

            // Null means no catalog entry matched the specifier.
            return null;
        }

        /// <summary>
        /// Delete the specified DTM from the project.
        /// </summary>
        /// <param name="nodeId">Identifies the parent node that contains a child node to delete.</param>
        /// <param name="dtmLocation">Unique path to the DTM within Gateway DTM or Host DTM hierarchy.</param>
        /// <returns>Returns a value indicating whether a DTM is deleted.</returns>
        internal virtual bool DeleteChild(string nodeId, string dtmLocation)
        {
            // A null node ID is refused before the topology is consulted.
            if (nodeId == null)
            {
                return false;
            }

            // Part 0 of the channel path names the parent to detach from; the topology must
            // validate that pair before anything is changed.
            string deleteNodeId = XmlFunctions.RetrievePartFromChannelPath(dtmLocation, 0);
            if (!this.dtmTopology.ValidateRemoveDTM(nodeId, deleteNodeId))
            {
                return false;
            }

            // Only delete the target DTM when it has no child nodes.
            bool removeDtm = false;

            var instance = this.dtmTopology.FindNodeWithPreliminary(nodeId);
            if (instance != null)
            {
                // A missing node counts the same as one with children: removeDtm stays false and
                // nothing is deleted.
                removeDtm = instance.ChildNodes.Count() == 0;
            }

            if (!removeDtm)
            {
                return false;
            }

            // The node is only unlinked from this parent here; it stays in the DTM list while
            // other parents still reference it.
            this.dtmTopology.RemoveDTM(nodeId, deleteNodeId, false, true);

            // The list entry is removed only once the node has neither parents nor children, so
            // shared DTMs survive removal from one parent.
            if (this.IsNodeUnused(instance))
            {
                // also remove DTM instance from list
                this.dtmList.RemoveDTM(nodeId, true);
            }

            return true;
        }

        /// <summary>
        /// Gets the child nodes with communication channel for the specified channel path.
        /// </summary>
        /// <param name="parentNode">Identifies the parent node.</param>
        /// <param name="dtmLocation">Unique path to the FDT topology node(s) hosting the IFdtChannel implementation to be returned.</param>
        /// <returns>A string containing the node IDs and communication channel IDs separated by semicolon</returns>
        internal virtual string GetChildNodes(string parentNode, string dtmLocation)
        {
            const string rootTag = "<nodes>";
            const string rootEndingTag = "</nodes>";
            const string rootTagClosing = ">";

            // The wrapper is built up front so a failure below still returns a document;
            // exceptions from the lookup are swallowed and give an empty node list.
            StringBuilder nodesXmlWithChannel = CreateXmlString(new[] { rootTag }, new[] { string.Empty });
            nodesXmlWithChannel.Append(rootTagClosing);

            // Returning the requested child nodes
            try
            {
                string nodesXml;
                // Both arguments null selects the root nodes; any other combination is treated as
                // a child lookup.
                if (parentNode == null && dtmLocation == null)
                {
                    // Root node(s)
                    nodesXml = this.GetRootNodes();
                }
                else
                {
                    // Child nodes
                    nodesXml = this.GetSubNodes(parentNode, dtmLocation);
                }

                if (nodesXml != null)
                {
                    nodesXmlWithChannel.Append(nodesXml);
                }
            }
            catch
            {
            }
            finally
            {
                nodesXmlWithChannel.Append(rootEndingTag);
            }

            return nodesXmlWithChannel.ToString();
        }

        /// <summary>
        /// Returns a list of all DTMs.
        /// </summary>
        /// <param name="fdtVersionToUse">Contains the FDT version that is used to select the DTM information.</param>
        /// <returns>The xml document with all available DTM infos populated in an string format</returns>
        internal virtual string GetDtmInfoList(FDTVersion fdtVersionToUse)
        {
            // The FDT version is converted once so every catalog entry is compared against the
            // same .NET version value.
            Version netVersionToUse = fdtVersionToUse.ConvertToNetVersion();
            StringBuilder dtmInfos = CreateXmlString(new[] { ROOT_TAG_FDT_DTM_INFO_LIST, ROOT_TAG_FDT_DTM_INFO, ROOT_TAG_DTM_INFO }, new[] { string.Empty, XML_ELEMENT_INFO, XML_ELEMENT_INFO });
            dtmInfos.Append(ENDING_ROOT_TAG_FDT_DTM_INFO_LIST);

            using (ICatalogProxy catalog = this.projectInstance.GetCatalogProxy())
            {
                foreach (IDtmInfoEntry dtmInfo in catalog.AllDtmInfos)
                {
                    // filter Gateway DTM because they aren't part of DTM Info List
                    if (dtmInfo.DeviceTypes[0].DTMType == Fdt.Dtm.DtmCategory.Gateway)
                    {
                        continue;
                    }

                    // Checking the Feature_OnlyCreateVendorDtm's settings value. Default is true.
                    // - DTM with higher version should be skipped when this feature has been activated.
                    // - otherwise every DTM with the same major version will be returned.
                    bool skipHigherVersion = this.Settings.GetSetting(SETTING_FEATURE_ONLY_CREATE_VENDOR_DTM, true);

                    // Compare FDT version number, only return DTMs match the version requirements
                    var version = dtmInfo.FdtVersion;

                    // Strict compare the version, skip DTMs with a higher version
                    if (skipHigherVersion)
                    {
                        // Strict mode keeps every DTM at or below the requested version, e.g. 1.2
                        // and 1.2.1 pass for 1.2.1 but 1.2.2 does not.
                        if (version > netVersionToUse)
                        {
                            continue;
                        }
                    }

                    // Relaxed compare version
                    else
                    {
                        // Relaxed mode only checks the major number, so for 1.2 any 1.x DTM
                        // passes, including higher minor versions.
                        if (version.Major != netVersionToUse.Major)
                        {
                            continue;
                        }
                    }

                    // append with tag into
                    StringBuilder actlInfo = new StringBuilder(((IDtmInfoEntryFdt1)dtmInfo).DtmInfoXml);
                    // The tag substitutions rewrite the stored info XML so it nests under the list
                    // root built by CreateXmlString.
                    actlInfo.Replace(ROOT_TAG_DTM_INFO, ENDING_TAG_DTM_INFO).Replace(XML_ELEMENT_INFO, XML_ELEMENT_INFO_ENDING);
                    dtmInfos.Append(ROOT_TAG_DTM_INFO);
                    dtmInfos.Append(actlInfo);
                    dtmInfos.Append(ENDING_TAG_DTM_INFO);
                }
            }

            return dtmInfos.Append(ENDING_ROOT_TAG_FDT_DTM_INFO_LIST).ToString();
        }

        /// <summary>
        /// Returns a list of available BTMs.
        /// </summary>
        /// <returns>Returns an XML string containing DTM infos for all available BTMs.</returns>
        internal virtual string GetBtmInfoList()
        {
            StringBuilder btmInfos = CreateXmlString(new[] { ROOT_TAG_FDT_BTM_INFO_LIST, ROOT_TAG_FDT_DTM_INFO, ROOT_TAG_DTM_INFO }, new[] { string.Empty, XML_ELEMENT_BTM_INFO, XML_ELEMENT_INFO });
            btmInfos.Append(ENDING_ROOT_TAG_FDT_BTM_INFO_LIST);

            using (ICatalogProxy catalog = this.projectInstance.GetCatalogProxy())
            {
                foreach (IDtmInfoEntry dtmInfo in catalog.AllDtmInfos)
                {
                    // only Gateway DTMs are returned as part of BTM Info List
                    if (dtmInfo.DeviceTypes[0].DTMType != Fdt.Dtm.DtmCategory.Gateway)
                    {
                        continue;
                    }

                    // append with tag into
                    StringBuilder actlInfo = new StringBuilder(((IDtmInfoEntryFdt1)dtmInfo).DtmInfoXml);
                    // Same rewrite as the DTM info list, but the info element is mapped to its BTM
                    // ending form.
                    actlInfo.Replace(ROOT_TAG_DTM_INFO, ENDING_TAG_DTM_INFO).Replace(XML_ELEMENT_INFO, XML_ELEMENT_BTM_INFO_ENDING);
                    btmInfos.Append(ROOT_TAG_DTM_INFO);
                    btmInfos.Append(actlInfo);
                    btmInfos.Append(ENDING_TAG_DTM_INFO);
                }
            }

            return btmInfos.Append(ENDING_ROOT_TAG_FDT_BTM_INFO_LIST).ToString();
        }

        /// <summary>
        /// Gets the parent nodes for the specified channel path.
        /// </summary>
        /// <param name="dtmLocation">Unique path to the FDT topology node(s) hosting the IFdtChannel implementation to be returned.</param>
        /// <returns>A string containing the node IDs separated by semicolon</returns>
        internal virtual string GetParentNodes(string dtmLocation)
        {
            const string RootTag = "<nodes>";
            const string RootTagClosing = ">";
            const string RootEndingTag = "</nodes>";

            StringBuilder nodesXml = CreateXmlString(new[] { RootTag }, new[] { string.Empty });
            nodesXml.Append(RootTagClosing);

            // Returning the requested parent nodes
            try
            {
                // Any failure while walking the parents leaves just the empty node list, since the
                // catch below discards it.
                var node = this.dtmTopology.FindNodeWithPreliminary(dtmLocation);

                if (node != null)
                {
                    // Filter out the parent node which is "communication channel"
                    List<string> parentNodes = new List<string>(node.ParentNodeIDs);

                    int i = 0;
                    // The index only advances when nothing was removed, because RemoveAt shifts
                    // the next entry into position i.
                    while (i < parentNodes.Count)
                    {
                        string nodeId = parentNodes[i];
                        var parent = this.dtmTopology.FindNodeWithPreliminary(nodeId);

                        // Since commchannels are no longer supported (FDT1.2.2 did not include commchannels),
                        // filter out any entry that is a commchannel
                        if (parent is ICommChannelNode)
                        {
                            // remove the entry
                            parentNodes.RemoveAt(i);
                        }
                        else
                        {
                            // step to the next node
                            i++;
                        }
                    }

                    int count = parentNodes.Count;
                    if (count > 0)
                    {
                        StringBuilder sb = new StringBuilder();
                        // Entries after the first are separated by a single semicolon and closed
                        // by one end tag only when there is more than one parent.
                        sb.AppendFormat("<node dtmLocation=\"{0}\">", parentNodes[0]);
                        // append information for each further parent node
                        if (count > 1)
                        {
                            sb.Append(";");
                            for (int index = 1; index < count; index++)
                            {
                                sb.AppendFormat("<node dtmLocation=\"{0}\">", parentNodes[index]);
                            }

                            sb.Append("</node>");
                        }

                        nodesXml.Append(sb.ToString());
                    }
                }
            }
            catch
            {
            }

            return nodesXml.Append(RootEndingTag).ToString();
        }

        /// <summary>
        /// Moves the specified DTM to a new gateway.
        /// </summary>
        /// <param name="nodeId">Identifies the current parent node.</param>
        /// <param name="dtmLocation">Identifies the new parent node and the relative location of the DTM within the new FDT topology tree.</param>
        /// <returns>Returns a value indicating whether the DTM is successfully moved.</returns>
        internal virtual bool MoveChild(string nodeId, string dtmLocation)
        {
            bool isModified = false;
            // For a root node the answer is final: it reports true only when no target location
            // was given, and no move is attempted.
            if (this.IsNodeRootNode(nodeId, dtmLocation, ref isModified))
            {
                return isModified;
            }

            // The node is assumed to exist here; a missing node makes the next line throw.
            var instance = this.dtmTopology.FindNodeWithPreliminary(nodeId);
            var parentNodes = instance.ParentNodes;
            // Every current parent must allow the removal, otherwise the DTM stays where it is and
            // false is returned.
            if (!this.CanDtmBeRemoved(nodeId, parentNodes))
            {
                return isModified;
            }

            string newCommunicationChannel = XmlFunctions.RetrievePartFromChannelPath(dtmLocation, 1);
            string newParentNode = XmlFunctions.RetrievePartFromChannelPath(dtmLocation, 0);

            if (parentNodes.Count() > 0)
            {
                try
                {
                    // Only the first parent is used as the source of the move; any move failure is
                    // reported as false instead of propagating.
                    this.dtmTopology.MoveDTM(nodeId, parentNodes[0].NodeID, newParentNode, newCommunicationChannel, null, true);
                    return true;
                }

                catch
                {
                    return false;
                }
            }

            return isModified;
        }

        #endregion

        /// <summary>
        /// Checks whether the specified DTM spec equals a certain DTM info.
        /// </summary>
        /// <param name="dtmSpec">The specification for the checked for DTM.</param>
        /// <param name="dtmInfo">The DTM info entry in XML format.</param>
        /// <returns>True if the relevant elements are identical, false otherwise.</returns>
        private static bool DtmSpecifierEqualsDtmInfo(string dtmSpec, string dtmInfo)
        {
            string specifier1 = CreateDtmSpecifier(dtmSpec);
            string specifier2 = CreateDtmSpecifier(dtmInfo);

            // The comparison ignores case, so specifiers that differ only in letter case count as
            // the same DTM.
            return string.Compare(specifier1, specifier2, StringComparison.OrdinalIgnoreCase) == 0;
        }

        /// <summary>
        /// Creates a DTM specifier out of a given DTM xml info and also normalizes the XML.
        /// </summary>
        /// <param name="xmlInfo">The xml to normalize.</param>
        /// <returns>The DTM specifier containing the most important items.</returns>
        private static string CreateDtmSpecifier(string xmlInfo)
        {
            // just concatenate some elements
            StringBuilder sb = new StringBuilder();
            XmlDocument doc = new XmlDocument();
            var nsManager = new XmlNamespaceManager(doc.NameTable);
            nsManager.AddNamespace("frame", "http://specs.fdtgroup.org/draft/fdt/schemas/Frame");
            nsManager.AddNamespace("ft", "http://specs.fdtgroup.org/draft/fdt/schemas/FDT");
            nsManager.AddNamespace("file", "http://specs.fdtgroup.org/v1.2/schemas/File");
            // LoadXml throws on malformed input; callers get that exception unchanged.
            doc.LoadXml(xmlInfo);

            XmlNode node = doc.SelectSingleNode("frame:DTMInfo/frame:Identification", nsManager);
            if (node == null)
            {
                nsManager.AddNamespace("btm", "http://specs.fdtgroup.org/v1.2/schemas/BTM");
                // The BTM namespace is added only when the DTMInfo path fails, so gateway info is
                // matched as BTMInfo with the frame Identification element.
                node = doc.SelectSingleNode("btm:BTMInfo/frame:Identification", nsManager);
            }

            // If neither path matches, node is null and this line throws.
            XmlAttributeCollection attributes = node.Attributes;
            XmlAttribute manAttr = attributes["Manufacturer"];
            if (manAttr != null)
            {
                sb.Append(manAttr.Value);
                // Missing attributes are skipped together with their separator, e.g. Manufacturer
                // A, ProductTypeID 5 and Version 1.0 give "A/5/1.0".
                sb.Append("/");
            }

            XmlAttribute typeIdAttr = attributes["ProductTypeID"];
            if (typeIdAttr != null)
            {
                sb.Append(typeIdAttr.Value);
                sb.Append("/");
            }

            XmlAttribute revAttr = attributes["ProductRevision"];
            if (revAttr != null)
            {
                sb.Append(revAttr.Value);
                sb.Append("/");
            }

            XmlAttribute versionAttr = attributes["Version"];
            if (versionAttr != null)
            {
                sb.Append(versionAttr.Value);
            }

            return sb.ToString();
        }

        /// <summary>
        /// Checks for the validity of all parent nodes.
        /// </summary>
        /// <param name="nodeId">The node or communication channel ID.</param>
        /// <param name="parentNodes">The collection of topology nodes.</param>
        /// <returns>Returns a value indicating whether all parent node can be removed.</returns>
        private bool CanDtmBeRemoved(string nodeId, ITopologyNodeCollection parentNodes)
        {
            // Stops at the first parent that refuses, so later parents are not validated.
            foreach (var node in parentNodes)
            {
                if (!this.dtmTopology.ValidateRemoveDTM(nodeId, node.NodeID))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Checks whether a topology node is completely unused and can be removed.
        /// </summary>
        /// <param name="node">Topology node to check.</param>
        /// <returns>True if node has no parents and no children, false otherwise.</returns>
        private bool IsNodeUnused(ITopologyNode node)
        {
            var parents = node.ParentNodes;
            var children = node.ChildNodes;

            bool noParents = parents.Count() == 0;
            bool noChildren = children.Count() == 0;

            return noParents && noChildren;
        }

        /// <summary>
        /// Gets the sub nodes of a node.
        /// </summary>
        /// <param name="currentNodeId">The node identifier of the node to get the sub nodes of.</param>
        /// <param name="dtmLocation">The DTM location.</param>
        /// <returns>The string containing all child nodes in XML format.</returns>
        private string GetSubNodes(string currentNodeId, string dtmLocation)
        {
            string parentNodeId = XmlFunctions.RetrievePartFromChannelPath(dtmLocation, 0);
            string commChannelID = XmlFunctions.RetrievePartFromChannelPath(dtmLocation, 1);

            // The node named in the location takes precedence; the current node is used only when
            // that lookup fails.
            var instanceToLookFor = this.dtmTopology.FindNodeWithPreliminary(parentNodeId) ?? this.dtmTopology.FindNodeWithPreliminary(currentNodeId);

            ReadOnlyCollection<string> nodes = instanceToLookFor.ChildNodeIDs;

            var count = 0;
            List<string> node = new List<string> { "<nodes>" };
            foreach (var sInstance in nodes)
            {
                IDTMTopologyNode instance = this.dtmTopology.FindNodeWithPreliminary(sInstance) as IDTMTopologyNode;

                if (instance != null)
                {
                    // The channel is read relative to the current node, not the node found from
                    // the location.
                    string subNodeChannelID = instance.GetCommChannelID(currentNodeId);
                    // A null channel in the location means every child node is listed regardless
                    // of its channel.
                    if (commChannelID == null || commChannelID == subNodeChannelID)
                    {
                        string form = "<node dtmLocation=\"" + sInstance + "\">";
                        node.Add(form);
                        count++;
                    }
                }
            }

            node.Add("</nodes>");

            // Null instead of an empty list lets the caller leave the outer wrapper without a
            // nested element.
            return count > 0 ? string.Concat(node.ToArray()) : null;
        }

        /// <summary>
        /// Gets the root nodes.
        /// </summary>
        /// <returns>The string containing all root nodes in XML format</returns>
        private string GetRootNodes()
        {
            ITopologyNodeCollection nodes = this.dtmTopology.RootNodes;

            if (nodes.Count() > 0)
            {
                List<string> node = new List<string> { "<nodes>" };

                foreach (ITopologyNode instance in nodes)
                {
                    string form = "<node dtmLocation=\"" + instance.NodeID + "\">";
                    node.Add(form);
                }

                node.Add("</nodes>");

                return string.Concat(node.ToArray());
            }

            return null;
        }

        #region private methodes

        /// <summary>
        /// Creates the string builder that holds the xml data.
        /// </summary>
        /// <param name="tags">tags to create</param>
        /// <param name="spaces">The extra separate spaces (not right away follows in the complete XML fragment the tag).</param>
        /// <returns>The string builder</returns>
        private static StringBuilder CreateXmlString(string[] tags, string[] spaces)
        {
            StringBuilder result = new StringBuilder(CONST_DEFAULT_STRING_SIZE);
            const string rootTagEndingTag = ">";
            const string spaceEndingTag = "\">";
            const string tagEndingTag = "\"";
            const string headerEndingTag = ">";

            // add xml declaration
            result.Append(XML_DECLARATION);

            // The tags and spaces arrays are paired by index, so spaces must be at least as long
            // as tags.
            for (int i = 0; i < tags.Length; i++)
            {
                string tag = tags[i];
                string space = spaces[i];

                result.Append(rootTagEndingTag);

                if (!string.IsNullOrEmpty(space))
                {
                    result.Append(BLANK_STRING);
                    result.Append(space);
                }

                result.Append(spaceEndingTag);

                result.Append(tag);

                result.Append(tagEndingTag);
            }

            return result.Append(headerEndingTag);
        }

        /// <summary>
        /// Gets the node identifier from DTM location.
        /// </summary>
        /// <param name="dtmLocation">The DTM location containing the channel path.</param>
        /// <returns>The node identifier for the first node in the channel path.</returns>
        private string GetNodeIdFromDtmLocation(string dtmLocation)
        {
            // get the node from the channel path
            string nextListNode = XmlFunctions.RetrievePartFromChannelPath(dtmLocation, 0);
            if (nextListNode == null)
            {
                return null;
            }

            // look for the DTM that must be contained in DTM topology
            var instance = this.dtmTopology.FindNodeWithPreliminary(nextListNode);
            // The ID is returned only when the node is known to the topology, including
            // preliminary nodes.
            return instance != null ? nextListNode : null;
        }

        /// <summary>
        /// Checks whether the node id is the root node.
        /// </summary>
        /// <param name="nodeId">The node id to check.</param>
        /// <param name="dtmLocation">The location string.</param>
        /// <param name="result">Output parameter representing the result of the check. True if this is the root node, false otherwise.</param>
        /// <returns>True of check could be done, false otherwise.</returns>
        private bool IsNodeRootNode(string nodeId, string dtmLocation, ref bool result)
        {
            result = false;

            // Detecting if the DTM is the root node.
            var rootNodes = this.dtmTopology.RootNodes;
            if (rootNodes.Contains(nodeId))
            {
                // The return value says whether the node is a root; the ref result says whether
                // that case counts as success.
                result = dtmLocation == null;
                return true;
            }

            return false;
        }

        #endregion
    }
}
