/*
 * Keeps the frame project's DTM list and DTM topology in step when a DTM asks to create, delete,
 * move or list child devices, and answers the FDT 1.x XML queries for the DTM and BTM entries in
 * the catalog. The constructor captures the project's DTM list and topology once. Each changing
 * operation asks the topology first and only then edits the DTM list, so a topology veto leaves
 * both untouched. Channel paths are split by XmlFunctions.RetrievePartFromChannelPath: part 0
 * serves as the node or port system tag and part 1 as the local address or channel id. Query
 * methods open an FDT root with namespace declarations through CreatePreparedStringBuilder and
 * close their list and root elements even when nothing matches.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Text;
using System.Xml;
using Fdt.Dtm;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Project.Internal;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// Utility class which can manage DTM creation, children nodes and relevant callbacks.
    /// This class is shared by different containers.
    /// </summary>
    internal class DtmTopologyCallbackManager : BaseAspects
    {
        #region CTor

        /// <summary>
        /// The cast requires the project's Topology to be a DtmTopology; any other implementation
        /// makes construction fail with InvalidCastException.
        /// </summary>
        public DtmTopologyCallbackManager( BaseAspects baseAspects, FrameProject frameProject )
            : base( baseAspects )
        {
            _frameProject = frameProject;
            _dtmList = _frameProject.DTMs;
            _topology = (DtmTopology)_frameProject.Topology;
        }

        #endregion

        #region Internal Methods

        /// <summary>
        /// Creates a DTM for the catalog device type that matches xmlDeviceType and hangs it below
        /// the node named in channelPath. Returns the new topology node id, or null when that
        /// parent node is unknown or no catalog entry matches. Only the first matching catalog
        /// entry is used.
        /// </summary>
        internal virtual string CreateChild( string xmlDeviceType, string channelPath )
        {
            string dtmId = ExtractValidNodeIdFromChannelPath( channelPath );

            // If device comes from relayDevices they have no DTM
            if ( dtmId == null )
            {
                return null;
            }

            // The second part of the channel path is passed to the topology as the local address
            // of the new DTM on the parent's port.
            string portLocalAddress = XmlFunctions.RetrievePartFromChannelPath( channelPath, 1 );

            // The catalog proxy is disposed when the using block ends, including on the early
            // return inside the loop.
            using ( var catalogProxy = _frameProject.GetCatalogProxy() )
            {
                DTMCatalogData.DeviceTypeInfoEntry[] deviceTypeInfos = catalogProxy.AllDeviceTypeInfos;
                foreach ( var deviceTypeInfo in deviceTypeInfos )
                {
                    string deviceType = deviceTypeInfo.FDTXml;
                    // Matching uses only the name, vendor, version and date of the version
                    // information, ignoring case. Two device type blobs with different layout or
                    // extra elements therefore still count as equal.
                    bool compareResult = CompareDeviceTypes( xmlDeviceType, deviceType );
                    if ( compareResult )
                    {
                        var typeInfoProvider = new Fdt12xTypeInfoProvider( deviceTypeInfo );
                        // The DTM is added to the list before it is placed in the topology,
                        // because the topology call needs the DTMID this step assigns.
                        IDTMListItem dtm = _dtmList.AddDtm( typeInfoProvider );

                        IDTMTopologyNode dtmNode;
                        try
                        {
                            dtmNode = _topology.AddDTM( dtm.DTMID, dtmId, portLocalAddress, true );
                        }
                        catch
                        {
                            // Rollback: if the topology rejects the new DTM, its list entry is
                            // removed again so that no DTM is left without a node, and the
                            // original exception is rethrown.
                            _dtmList.RemoveDTM( dtm.DTMID, true );
                            throw;
                        }

                        string nodeID = dtmNode.NodeID;
                        return nodeID;
                    }
                }
            }

            // Reached when no catalog entry matched; nothing has been added to the list or the
            // topology.
            return null;
        }


        /// <summary>
        /// Detaches a DTM from the port named by channelPath and drops it from the DTM list once it
        /// has neither parents nor children. Returns false, with nothing changed, when dtmId is
        /// null, the topology vetoes the removal, the node is not found or the node still has
        /// children.
        /// </summary>
        internal virtual bool DeleteChild( string dtmId, string channelPath )
        {
            if ( dtmId == null )
            {
                return false;
            }

            string portSystemTag = XmlFunctions.RetrievePartFromChannelPath( channelPath, 0 );

            // The topology validates before anything is changed, so a veto returns false with the
            // list and the topology unchanged.
            bool validateRemove = _topology.ValidateRemoveDTM( dtmId, portSystemTag );
            if ( !validateRemove )
            {
                return false;
            }

            bool removeFromList = false;
            ITopologyNode topologyNode = _topology.FindNodeInternal( dtmId );
            if ( topologyNode != null )
            {
                // A node that still has children cannot be deleted. For example, a gateway with
                // two devices below it returns false here.
                removeFromList = topologyNode.ChildNodes.Count() == 0;
            }

            if ( !removeFromList )
            {
                return false;
            }

            _topology.RemoveDTM( dtmId, portSystemTag, false );

            // The node fetched before RemoveDTM is checked afterwards. Only when it then reports
            // no parents and no children is the DTM removed from the list; a DTM still linked to
            // another parent stays in it.
            bool needToRemove = CanRemoveFromDtmList( topologyNode );
            if ( needToRemove )
            {
                _dtmList.RemoveDTM( dtmId, true );
            }

            return true;
        }

        /// <summary>
        /// Returns a DtmChildList document. When both arguments are null it lists the root nodes;
        /// otherwise it lists the children of the node found through the channel path, filtered by
        /// channel. An exception while collecting leaves the list empty rather than failing the
        /// call.
        /// </summary>
        internal virtual string GetChildNodes( string dtmId, string channelPath )
        {
            // Clients must interpret <EMPTY/>; so build not a blank
            // FDT-XML here. It also shall contain a <DtmChildList> element.
            StringBuilder fdtXml = CreatePreparedStringBuilder( new[] { "x-schema:DTMSystemTagListSchema.xml" }, new[] { String.Empty } );
            fdtXml.Append( "<DtmChildList>" );
            try
            {
                // The root branch is taken only when both arguments are null. A null dtmId
                // combined with a channel path still goes through GetDtmSystemTagListXml.
                var result = ( dtmId == null && channelPath == null ) ? GetDtmSystemTagListXmlForRootNodes() :
                                                    this.GetDtmSystemTagListXml( dtmId, channelPath );

                // A null result means there is nothing to list, so the DtmChildList element stays
                // empty.
                if ( result != null )
                {
                    fdtXml.Append( result );
                }
            }
            catch
            {
            }
            finally
            {
                // This is in finally, so the child list and the FDT root are closed even when
                // collecting throws.
                fdtXml.Append( "</DtmChildList></FDT>" );
            }

            return fdtXml.ToString();
        }


        /// <summary>
        /// Builds a DtmInfoList holding every non-communication catalog entry whose FDT version
        /// fits the requested one. Each entry's own FDT XML is wrapped in a dtmInfo:DtmInfo
        /// element.
        /// </summary>
        internal virtual string GetDtmInfoList( FDTVersion fdtVersion )
        {
            // The FDT version is converted to a .NET Version so that it can be compared directly
            // with each entry's FdtVersion.
            var netVersion = fdtVersion.ConvertToNetVersion();
            StringBuilder fdtXml = CreatePreparedStringBuilder( new[] { "x-schema:DTMInfoListSchema.xml", "x-schema:DTMInformationSchema.xml", "x-schema:FDTDataTypesSchema.xml" },
                                                                     new[] { String.Empty, "dtmInfo", "fdt" } );
            fdtXml.Append( "<DtmInfoList>" );

            using ( var catalogProxy = _frameProject.GetCatalogProxy() )
            {
                DTMCatalogData.DtmInfoEntry[] dtmInfoEntries = catalogProxy.AllDtmInfos;

                foreach ( var dtmInfo in dtmInfoEntries )
                {
                    // Only the first device type of an entry decides its category. Communication
                    // entries are left out here and reported by GetBtmInfoList instead.
                    if ( dtmInfo.DeviceTypes[0].DTMType != DtmCategory.Communication )
                    {
                        // With strictDtmInfoListVisibility on, entries newer than the requested
                        // version are hidden. For example, a request for 1.2 shows a 1.1 entry but
                        // hides a 2.0 entry.
                        if ( Settings.GetSetting( "configuration/appSettings/settings/add[@key = \"strictDtmInfoListVisibility\"]", true ) )
                        {
                            if ( dtmInfo.FdtVersion > netVersion )
                            {
                                continue;
                            }
                        }
                        else
                        {
                            // With the setting off, only the major version must match. A request
                            // for 1.2 then shows 1.0 and 1.5 entries but hides 2.0.
                            if ( dtmInfo.FdtVersion.Major != netVersion.Major )
                            {
                                continue;
                            }
                        }

                        var localFdtXml = new StringBuilder( dtmInfo.FdtXml );
                        // A plain text replace adds the dtmInfo prefix to these names so that the
                        // catalog XML fits the namespace declared in the header. It rewrites every
                        // occurrence of the text, wherever it appears.
                        localFdtXml.Replace( "FDTVersion", "dtmInfo:FDTVersion" ).Replace( "DtmDeviceTypes", "dtmInfo:DtmDeviceTypes" );
                        fdtXml.Append( "<dtmInfo:DtmInfo>" );
                        fdtXml.Append( localFdtXml );
                        fdtXml.Append( "</dtmInfo:DtmInfo>" );
                    }
                }
            }

            // Clients must interpret <EMPTY/>; so build not a blank
            // FDT-XML here. All other tags were closed in the internal loop.
            var returnValue = fdtXml.Append( "</DtmInfoList></FDT>" ).ToString();
            return returnValue;
        }


        /// <summary>
        /// Builds a BtmInfoList from the catalog entries whose first device type is in the
        /// communication category. There is no version filter.
        /// </summary>
        internal virtual string GetBtmInfoList()
        {
            StringBuilder fdtXml = CreatePreparedStringBuilder( new[] { "x-schema:BtmInfoListSchema.xml", "x-schema:BtmInformationSchema.xml", "x-schema:FDTDataTypesSchema.xml" },
                                                                     new[] { String.Empty, "btm", "fdt" } );
            fdtXml.Append( "<BtmInfoList>" );

            using ( var catalogProxy = _frameProject.GetCatalogProxy() )
            {
                DTMCatalogData.DtmInfoEntry[] dtmInfoEntries = catalogProxy.AllDtmInfos;
                foreach ( var btmInfo in dtmInfoEntries )
                {
                    if ( btmInfo.DeviceTypes[0].DTMType == DtmCategory.Communication )
                    {
                        var localFdtXml = new StringBuilder( btmInfo.FdtXml );
                        // The same text prefixing as in GetDtmInfoList, here with the btm prefix
                        // declared in the header.
                        localFdtXml.Replace( "FDTVersion", "btm:FDTVersion" ).Replace( "BtmBlockTypes", "btm:BtmBlockTypes" );
                        fdtXml.Append( "<btm:BtmInfo>" );
                        fdtXml.Append( localFdtXml );
                        fdtXml.Append( "</btm:BtmInfo>" );
                    }
                }
            }

            // Clients must interpret <EMPTY/>; so build not a blank
            // FDT-XML here. All other tags were closed in the internal loop.
            var returnValue = fdtXml.Append( "</BtmInfoList></FDT>" ).ToString();

            return returnValue;
        }


        /// <summary>
        /// Lists the parents of dtmId, skipping communication channel nodes. The first remaining
        /// parent becomes the primary parent and the rest go into a DtmSystemTagList. For example,
        /// parents [A, ch1, B] with ch1 a channel node give primary A and a list holding B. An
        /// exception leaves the list empty.
        /// </summary>
        internal virtual string GetParentNodes( string dtmId )
        {
            // Clients must interpret <EMPTY/>; so build not a blank
            // FDT-XML here. It also shall contain a <DtmParentList> element.
            StringBuilder fdtXml = CreatePreparedStringBuilder( new[] { "x-schema:DTMSystemTagListSchema.xml" }, new[] { String.Empty } );
            fdtXml.Append( "<DtmParentList>" );
            try
            {
                var topologyNodeBase = _topology.FindNodeInternal( dtmId ) as TopologyNodeBase;
                if ( topologyNodeBase != null )
                {
                    // Works on a copy so that the removals below do not touch the node's own
                    // parent id collection.
                    var parentNodes = new List<string>( topologyNodeBase.ParentNodeIDs );

                    int i = 0;
                    // i advances only when nothing is removed, because RemoveAt shifts the next id
                    // into slot i.
                    while ( i < parentNodes.Count )
                    {
                        string parentNode = parentNodes[i];

                        if ( _topology.FindNodeInternal( parentNode ) is ICommChannelNode )
                        {
                            parentNodes.RemoveAt( i );
                        }
                        else
                        {
                            i++;
                        }
                    }

                    int cnt = parentNodes.Count;
                    if ( cnt > 0 )
                    {
                        var localFdtXml = new StringBuilder();
                        localFdtXml.AppendFormat( "<DtmPrimaryParentSystemTag systemTag=\"{0}\"/>", parentNodes[0] );
                        if ( cnt > 1 )
                        {
                            localFdtXml.Append( "<DtmSystemTagList>" );
                            for ( int j = 1; j < cnt; j++ )
                            {
                                localFdtXml.AppendFormat( "<DtmSystemTag systemTag=\"{0}\"/>", parentNodes[j] );
                            }

                            localFdtXml.Append( "</DtmSystemTagList>" );
                        }

                        fdtXml.Append( localFdtXml.ToString() );
                    }
                }
            }
            catch
            {
            }

            var returnValue = fdtXml.Append( "</DtmParentList></FDT>" ).ToString();
            return returnValue;
        }


        /// <summary>
        /// Moves a DTM from its current parent to the port in destinationChannelPath. A root node
        /// is never moved; for it the result is true only when no destination is given. Otherwise
        /// every parent must allow the removal, and the move starts from the first parent. Returns
        /// false on a veto, when the node has no parents, or when MoveDTM throws.
        /// </summary>
        internal virtual bool MoveChild( string dtmId, string destinationChannelPath )
        {
            bool moveChildReturn = false;

            // moveChildReturn is set through ref and is the answer when the node turns out to be a
            // root node.
            bool isCommDtm = DetermineMoveOfCommDtm( dtmId, destinationChannelPath, ref moveChildReturn );
            if ( isCommDtm )
            {
                return moveChildReturn;
            }

            // DTMs have a single parent
            ITopologyNode topologyNode = _topology.FindNodeInternal( dtmId );
            ITopologyNodeCollection parentNodes = topologyNode.ParentNodes;

            bool canRemoveFromAllParents = CanRemoveFromAllParents( dtmId, parentNodes );
            if ( !canRemoveFromAllParents )
            {
                return moveChildReturn;
            }

            string portLocalAddress = XmlFunctions.RetrievePartFromChannelPath( destinationChannelPath, 1 );
            string destinationPortSystemTag = XmlFunctions.RetrievePartFromChannelPath( destinationChannelPath, 0 );

            // Only the first parent is used as the move's source; the other parents were only
            // checked for a veto.
            if ( parentNodes.Count() > 0 )
            {
                try
                {
                    _topology.MoveDTM( dtmId, parentNodes[0].NodeID, destinationPortSystemTag, portLocalAddress, null, true );
                    return true;
                }
                catch
                {
                    // Any exception from the topology is turned into a false result instead of
                    // reaching the caller.
                    return false;
                }
            }
            else
            {
                return moveChildReturn;
            }
        }
        #endregion

        #region Static Methods

        /// <summary>
        /// Two device types are equal when their identity strings from GetComparisonValueFromXml
        /// match ignoring case.
        /// </summary>
        private static bool CompareDeviceTypes( string firstDeviceType, string secondDeviceType )
        {
            var firstXmlInfo = GetComparisonValueFromXml( firstDeviceType );
            var secondXmlInfo = GetComparisonValueFromXml( secondDeviceType );

            bool equalDeviceTypes = String.Compare( firstXmlInfo, secondXmlInfo, StringComparison.OrdinalIgnoreCase ) == 0;
            return equalDeviceTypes;
        }

        /// <summary>
        /// Builds an identity string "name,vendor,version,date" from the VersionInformation of a
        /// device type, or of a BTM block type when no device type is present. A missing attribute
        /// is skipped together with its comma. For example, name X and vendor Y with no version or
        /// date give "X,Y,".
        /// </summary>
        private static string GetComparisonValueFromXml( string xmlDevice )
        {
            var sb = new StringBuilder();

            var doc = new XmlDocument();
            // With no resolver, external DTDs and entities are not fetched while the catalog XML
            // is loaded.
            doc.XmlResolver = null;
            var namespaceManager = new XmlNamespaceManager( doc.NameTable );
            namespaceManager.AddNamespace( "ns", "x-schema:DTMProtocolsSchema.xml" );
            namespaceManager.AddNamespace( "fdt", "x-schema:FDTDataTypesSchema.xml" );
            namespaceManager.AddNamespace( "dtmInfo", "x-schema:DTMInformationSchema.xml" );
            doc.LoadXml( xmlDevice );

            var versionInformationNode = doc.SelectSingleNode( "//fdt:DtmDeviceType/fdt:VersionInformation", namespaceManager );
            // The btm namespace is registered only for this fallback lookup of communication block
            // types.
            if ( versionInformationNode == null )
            {
                namespaceManager.AddNamespace( "btm", "x-schema:BtmDataTypesSchema.xml" );
                versionInformationNode = doc.SelectSingleNode( "//btm:BtmBlockType/fdt:VersionInformation", namespaceManager );
            }

            var xmlAttributes = versionInformationNode.Attributes;
            var name = xmlAttributes["name"];
            if ( name != null )
            {
                sb.Append( name.Value );
                sb.Append( "," );
            }

            var vendor = xmlAttributes["vendor"];
            if ( vendor != null )
            {
                sb.Append( vendor.Value );
                sb.Append( "," );
            }

            var version = xmlAttributes["version"];
            if ( version != null )
            {
                sb.Append( version.Value );
                sb.Append( "," );
            }

            var date = xmlAttributes["date"];
            if ( date != null )
            {
                sb.Append( date.Value );
            }

            return sb.ToString();
        }

        /// <summary>
        /// Writes the XML declaration and an open FDT tag with one xmlns attribute per namespace;
        /// an empty prefix declares the default namespace. For example, (["a","b"], ["","p"]) gives
        /// &lt;FDT xmlns="a" xmlns:p="b"&gt;. prefixes needs at least as many items as namespaces,
        /// and callers must append the closing FDT tag themselves.
        /// </summary>
        private static StringBuilder CreatePreparedStringBuilder( string[] namespaces, string[] prefixes )
        {
            var stringBuilder = new StringBuilder( "<?xml version=\"1.0\"?>" );
            stringBuilder.Append( "<FDT" );

            for ( int i = 0; i < namespaces.Length; i++ )
            {
                var ns = namespaces[i];
                var pre = prefixes[i];

                stringBuilder.Append( " xmlns" );
                if ( !String.IsNullOrEmpty( pre ) )
                {
                    stringBuilder.Append( ":" );
                    stringBuilder.Append( pre );
                }

                stringBuilder.Append( "=\"" );
                stringBuilder.Append( ns );
                stringBuilder.Append( "\"" );
            }

            return stringBuilder.Append( ">" );
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Returns the first part of the channel path only when the topology knows a node with that
        /// id, otherwise null.
        /// </summary>
        [SuppressMessage( "Microsoft.Performance", "CA1804:RemoveUnusedLocals" )]
        private string ExtractValidNodeIdFromChannelPath( string channelPath )
        {
            string dtmId = XmlFunctions.RetrievePartFromChannelPath( channelPath, 0 );

            if ( dtmId == null )
            {
                return null;
            }

            ITopologyNode node = _topology.FindNodeInternal( dtmId );

            if ( node != null )
            {
                return dtmId;
            }

            return null;
        }

        /// <summary>
        /// Returns true when dtmId is one of the topology's root nodes. In that case
        /// moveChildReturn is true only when no destination is given, so moving a root node onto a
        /// port reports false.
        /// </summary>
        private bool DetermineMoveOfCommDtm( string dtmId, string destinationChannelPath, ref bool moveChildReturn )
        {
            moveChildReturn = false;

            if ( _topology.RootNodes.Contains( dtmId ) )
            {
                moveChildReturn = destinationChannelPath == null;
                return true;
            }

            return false;
        }

        /// <summary>
        /// Asks the topology, parent by parent, whether nodeId may be detached, and stops at the
        /// first veto. With no parents it returns true.
        /// </summary>
        private bool CanRemoveFromAllParents( string nodeId, ITopologyNodeCollection parents )
        {
            foreach ( ITopologyNode parentNode in parents )
            {
                bool validateDtmRemove = _topology.ValidateRemoveDTM( nodeId, parentNode.NodeID );

                if ( !validateDtmRemove )
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// A DTM may leave the list only when it is linked to no parent and has no children.
        /// </summary>
        private bool CanRemoveFromDtmList( ITopologyNode topologyNode )
        {
            var parentNodeCollection = topologyNode.ParentNodes;
            var childNodeCollection = topologyNode.ChildNodes;

            bool parentNodeCollectionIsEmpty = parentNodeCollection.Count() == 0;
            bool childNodeCollectionIsEmpty = childNodeCollection.Count() == 0;

            return parentNodeCollectionIsEmpty && childNodeCollectionIsEmpty;
        }

        /// <summary>
        /// Looks up the node through the port tag from the channel path and falls back to dtmId;
        /// the cast requires a TopologyNodeBase. When the path has a second part, only children
        /// whose channel id toward dtmId equals it are listed. Returns null when no child
        /// qualifies, so the caller leaves out the tag list.
        /// </summary>
        private string GetDtmSystemTagListXml( string dtmId, string channelPath )
        {
            var portSystemTag = XmlFunctions.RetrievePartFromChannelPath( channelPath, 0 );
            var destinationPortClass = XmlFunctions.RetrievePartFromChannelPath( channelPath, 1 );

            var node = _topology.FindNodeInternal( portSystemTag ) ?? _topology.FindNodeInternal( dtmId );
            var topologyNodeBase = (TopologyNodeBase)node;

            var childNodes = topologyNodeBase.ChildNodeIDs;

            int amount = 0;
            var result = new List<string> { "<DtmSystemTagList>" };

            foreach ( var childNodeId in childNodes )
            {
                var childNode = _topology.FindNodeInternal( childNodeId ) as IDTMTopologyNode;
                if ( childNode != null )
                {
                    // This is the channel id the child reports for its link to dtmId; it is
                    // compared with the second part of the path.
                    var localChannelId = childNode.GetCommChannelID( dtmId );

                    if ( destinationPortClass == null || destinationPortClass == localChannelId )
                    {
                        var childSystemTag = "<DtmSystemTag systemTag=\"" + childNodeId + "\"/>";
                        result.Add( childSystemTag );
                        ++amount;
                    }
                }
            }


            result.Add( "</DtmSystemTagList>" );

            // amount counts the accepted children. The opening and closing tags are in the list
            // from the start, so the list's own length cannot tell whether anything matched.
            return amount > 0 ? String.Concat( result.ToArray() ) : null;
        }

        /// <summary>
        /// Lists every root node as a DtmSystemTag, or returns null when there are none so that the
        /// caller's DtmChildList stays empty.
        /// </summary>
        private string GetDtmSystemTagListXmlForRootNodes()
        {
            var rootNodes = _topology.RootNodes;
            if ( rootNodes.Count() <= 0 )
            {
                return null;
            }

            var result = new List<string> { "<DtmSystemTagList>" };
            foreach ( ITopologyNode rootNode in rootNodes )
            {
                var childSystemTag = "<DtmSystemTag systemTag=\"" + rootNode.NodeID + "\"/>";
                result.Add( childSystemTag );
            }

            result.Add( "</DtmSystemTagList>" );
            return String.Concat( result.ToArray() );
        }

        #endregion

        #region Local Variables

        /// <summary>
        /// These are captured once in the constructor and shared by all operations; the list and
        /// topology are the project's own objects, not copies.
        /// </summary>
        readonly FrameProject _frameProject;
        readonly IDTMList _dtmList;
        readonly DtmTopology _topology;

        #endregion
    }
}
