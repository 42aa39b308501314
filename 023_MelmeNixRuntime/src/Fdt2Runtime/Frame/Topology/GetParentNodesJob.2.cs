/*
 * Collects every topology node that has the calling DTM as a child, each paired with the channel
 * reference linking it to the caller; FrameTopology.GetParentNodes uses this result. It finds
 * parents by scanning every node in the topology and testing whether that node's children contain
 * the caller. The cost therefore grows with the size of the whole topology. Each parent goes
 * through GetTopologyNode, and parents for which it yields null are skipped.
 */
using System;
using System.Linq;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt.Communication;
using Fdt;
using Fdt.Frame;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents the job that operates on the FDT topology.
    /// </summary>
    internal class GetParentNodesJob : GetXxxNodesJob
    {
        #region Fields

        private readonly Guid _callerSystemTag;

        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="GetParentNodesJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="callerSystemTag">The SystemTag of the instance that requests parent nodes.</param>
        public GetParentNodesJob(BaseAspects baseAspects, Guid callerSystemTag)
            : base(baseAspects)
        {
            _callerSystemTag = callerSystemTag;
        }

        #endregion

        #region GetNodesWorkerJob Implementation

        /// <summary>
        /// <see cref="SynchronousCallbackJob.ExecuteImpl"/>
        /// </summary>
        protected override object ExecuteImpl()
        {
            var returnValue = new ParentTopologyNodes();

            var dtmList = FrameProject.DTMs;

            var parentSystemTag = GuidConverter.GuidToString(_callerSystemTag);

            ITopology topology = FrameProject.Topology;
            // Despite its name, this is the caller's own node, looked up by the caller's tag.
            ITopologyNode parentNode = topology.AllNodes[parentSystemTag];
            IDTMTopologyNode dtmParentNode = parentNode as IDTMTopologyNode;
            ITopologyNodeCollection allNodes = topology.AllNodes;
            foreach (ITopologyNode node in allNodes)
            {
                ITopologyNodeCollection childNodes = node.ChildNodes;
                // A node counts as a parent when its ChildNodes contains the caller. For example,
                // if gateway G holds caller C, the scan reaches G and adds G.
                if ((childNodes != null) && childNodes.Contains(parentNode))
                {
                    IDTMTopologyNode dtmNode = node as IDTMTopologyNode;
                    if (dtmNode != null)
                    {
                        // The parent is asked for the comm channel id that belongs to the caller's
                        // node id. That channel and the parent's tag form the channel reference.
                        string commChannelId = dtmNode.GetCommChannelID(dtmParentNode.NodeID);
                        ChannelReference reference =
                            new ChannelReference(GuidConverter.StringToGuid(dtmNode.NodeID), commChannelId);

                        // The parent's DTM list entry supplies the tag and type info for the
                        // TopologyNode.
                        IDTMListItem dtmItem = dtmList[dtmNode.NodeID];
                        TopologyNode parent = GetTopologyNode(dtmItem, reference);
                        if (parent != null)
                        {
                            returnValue.ParentTopologyNodesList.Add(parent);
                        }
                    }
                }
            }

            // The result is a fresh ParentTopologyNodes built from GetValidList of the collected
            // entries.
            return new ParentTopologyNodes(returnValue.ParentTopologyNodesList.GetValidList());
        }

        /// <summary>
        /// <see cref="SynchronousCallbackJob.Cleanup"/>
        /// </summary>
        protected override void Cleanup()
        {
            base.Cleanup();
        }

        #endregion
    }
}
