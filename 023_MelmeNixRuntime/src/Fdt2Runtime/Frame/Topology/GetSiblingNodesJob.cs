/*
 * Collects the siblings of a DTM node. For each parent it takes the children in the channel
 * through which the node hangs under that parent, keeps those that pass the SiblingFilter relative
 * to the node, and pairs each kept child with the parent's node ID. The pairs are then turned into
 * TopologyNode objects, each carrying a channel reference to that parent and channel. A child that
 * shares several parents with the node is added once per shared parent.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>A job to get siblings.</summary>
    internal class GetSiblingNodesJob : GetXxxNodesJob
    {
        private readonly string _currentNodeId;
        private readonly SiblingFilter _filter;

        public GetSiblingNodesJob(BaseAspects baseAspects, Guid dtmSystemTag, SiblingFilter filter) : base (baseAspects)
        {
            // The tag is stored in the string node ID form so it can be compared directly with
            // NodeID values while filtering.
            _currentNodeId    = ComponentImplementation.Utilities.GuidConverter.GuidToString(dtmSystemTag);
            _filter           = filter;
        }

        protected override object ExecuteImpl()
        {
            List<KeyValuePair<ITopologyNode, string>> siblingNodesInfo = GetSiblingNodeInfos();
            FdtList<TopologyNode> childNodeList = CreateTopologyNodeList(siblingNodesInfo);

            SiblingTopologyNodes result = new SiblingTopologyNodes 
            { 
                TopologyNodes = ComponentImplementation.Utilities.FdtDatatypeHelper.GetValidList(childNodeList) 
            };

            // result may empty list but not null
            return result;
        }

        /// <summary>Gets all siblings of given node ID.</summary>
        /// <returns>All children in pairs with their parent's node ID.</returns>
        private List<KeyValuePair<ITopologyNode, string>> GetSiblingNodeInfos()
        {
            var requestingNode = ((ComponentImplementation.Project.DtmTopology)FrameProject.Topology).FindNodeInternal(_currentNodeId);
            // Every parent is visited, so a node under two parents gets siblings from both
            // parents' channels.
            ITopologyNodeCollection parents = requestingNode.ParentNodes;
            List<KeyValuePair<ITopologyNode, string>> siblings = new List<KeyValuePair<ITopologyNode, string>>();

            foreach (ITopologyNode parent in parents)
            {
                GetSiblingsFromParent(requestingNode, parent, siblings);
            }

            return siblings;
        }

        private void GetSiblingsFromParent(ITopologyNode requestingNode, ITopologyNode parentNode, List<KeyValuePair<ITopologyNode, string>> siblings)
        {
            // This is the requesting node's channel under this particular parent. Children of the
            // same parent that sit in other channels are not siblings here.
            string commChannelId = requestingNode.GetCommChannelID(parentNode.NodeID);
            ITopologyNodeCollection children = parentNode.GetChildrenInChannel(commChannelId);

            if (children.Count() == 0)
            {
                return;
            }

            // A filter value that matches none of the cases adds nothing for this parent.
            switch (_filter)
            {
                case SiblingFilter.All:
                    AddSiblingsAll(parentNode.NodeID, children, siblings);
                    break;

                case SiblingFilter.Predecessors:
                    AddSiblingsPredecessors(parentNode.NodeID, children, siblings);
                    break;

                case SiblingFilter.Successors:
                    AddSiblingsSuccessors(parentNode.NodeID, children, siblings);
                    break;
            }
        }

        /// <summary>
        /// Adds every child of the channel except the requesting node itself. For children [A, B,
        /// C] with current B, this adds A and C.
        /// </summary>
        private void AddSiblingsAll(string nodeId, ITopologyNodeCollection children, List<KeyValuePair<ITopologyNode, string>> siblings)
        {
            foreach (ITopologyNode node in children)
            {
                if(node.NodeID != _currentNodeId)
                {
                    siblings.Add(new KeyValuePair<ITopologyNode, string>(node, nodeId));
                }
            }
        }

        /// <summary>
        /// Adds children in collection order until the requesting node is reached. For [A, B, C]
        /// with current B only A is added; if the current node is not among the children, all of
        /// them are added.
        /// </summary>
        private void AddSiblingsPredecessors(string nodeId, ITopologyNodeCollection children, List<KeyValuePair<ITopologyNode, string>> siblings)
        {
            foreach (ITopologyNode node in children)
            {
                if(node.NodeID == _currentNodeId)
                {
                    break;
                }
                siblings.Add(new KeyValuePair<ITopologyNode, string>(node, nodeId));
            }
        }

        /// <summary>
        /// The flag turns true once the requesting node is seen. The add check comes before the
        /// match check, so the node itself is never added. For [A, B, C] with current B only C is
        /// added.
        /// </summary>
        private void AddSiblingsSuccessors(string nodeId, ITopologyNodeCollection children, List<KeyValuePair<ITopologyNode, string>> siblings)
        {
            bool searchingForCurrentNode = false;
             
             foreach (ITopologyNode node in children)
            {
                if(searchingForCurrentNode == true)
                {
                    siblings.Add(new KeyValuePair<ITopologyNode, string>(node, nodeId));
                }

                if(node.NodeID == _currentNodeId)
                {
                    searchingForCurrentNode = true;
                }
            }
        }

        /// <summary>Creates a topology node list form list of pairs. key - topology node, value - a node ID of the parent node (required for channel data)</summary>
        /// <param name="siblings">List of siblings.</param>
        /// <returns>Converted fdt list to be returned by the server.</returns>
        private FdtList<TopologyNode> CreateTopologyNodeList(List<KeyValuePair<ITopologyNode, string>> siblings)
        {

            // Each pair yields at most one node. The parent ID string is parsed with the Guid
            // constructor to form the channel reference's DTM tag, and the channel ID is read from
            // the sibling for that parent. Siblings for which GetTopologyNode returns null are
            // dropped.
            var childNodeList = new FdtList<TopologyNode>();

            foreach (var sibling in siblings)
            {
                IDTMListItem dtmListItem = FrameProject.DTMs[sibling.Key.NodeID];
                ChannelReference channelReference = new ChannelReference(new Guid(sibling.Value), sibling.Key.GetCommChannelID(sibling.Value));

                TopologyNode node = GetTopologyNode(dtmListItem, channelReference);

                if (node != null)
                {
                    childNodeList.Add(node);
                }
            }

            return childNodeList;
        }

    }
}
