namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents a path-based topology node of the logical topology in relation to one DTM. For more details refer 
    /// to <see cref="ITopologyNode"/> Interface.
    /// </summary>
    public interface IDTMTopologyNode : ITopologyNode
    {
        /// <summary>
        /// Sibling nodes of this node. Becomes available via Topology API. 
        /// </summary>
        /// <remarks>
        ///  Siblings means all nodes that have the same parent node with respect to the parent DTM.
        /// If <paramref name="includeOtherChannels"/> is true then all siblings from all corresponding child 
        /// node's comm channels are returned.
        /// Can also be used in conjunction with the <see cref="ITopologyNode.ParentNodes"/> information provided by 
        /// this class.
        /// <para>Example:<p/>
        /// Sibling Nodes to A3 are: A1, A2 and A4. If includeOtherChannels is true also A5 and A6 are returned.<p/>
        /// 
        /// DTM2 is a HART modem with 2 HART communication channels (<see cref="ICommChannelProxy"/>).
        /// 
        /// ----DTM1<p/>
        /// ----------DTM2 channel 1<p/>
        /// -----------------A1<p/>
        /// -----------------A2<p/>
        /// -----------------A3<p/>
        /// -----------------A4<p/>
        /// ----------DTM2 channel 2
        /// -----------------A5
        /// -----------------A6
        /// 
        /// Based on the example given in ParentNodes this is the output of GetSiblingNodes(false, true):
        /// ChildNode.NodeID = "A1", ChildNode.SystemTag = 3, Parents "DTM2" 
        /// ChildNode.NodeID = "A2", ChildNode.SystemTag = 4, Parents "DTM2"
        /// ChildNode.NodeID = "A3", ChildNode.SystemTag = 5, Parents "DTM2"
        /// ChildNode.NodeID = "A4", ChildNode.SystemTag = 6, Parents "DTM2" - Fieldbus example Parents "DTM1" 
        /// 
        /// Based on the example given in ParentNodes this is the output of GetSiblingNodes(true, true):
        /// ChildNode.NodeID = "A1", ChildNode.SystemTag = 3, Parents "DTM2" 
        /// ChildNode.NodeID = "A2", ChildNode.SystemTag = 4, Parents "DTM2"
        /// ChildNode.NodeID = "A3", ChildNode.SystemTag = 5, Parents "DTM2"
        /// ChildNode.NodeID = "A4", ChildNode.SystemTag = 6, Parents "DTM2" - Fieldbus example Parents "DTM1" 
        /// ChildNode.NodeID = "A5", ChildNode.SystemTag = 7, Parents "DTM2" 
        /// ChildNode.NodeID = "A6", ChildNode.SystemTag = 8, Parents "DTM2"
        /// 
        /// </para>
        /// </remarks>
        /// <param name="includeOtherChannels">Whether other communication channels should be considered</param>
        /// <param name="includeMe">Whether the current node should also be returned</param>
        ITopologyNodeCollection GetSiblingNodes(bool includeOtherChannels, bool includeMe);
    }
}
