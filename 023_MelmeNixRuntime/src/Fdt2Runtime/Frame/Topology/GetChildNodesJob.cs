/*
 * Lists the DTM children attached to one specific channel of a gateway DTM;
 * FrameTopology.GetChildNodes runs this job synchronously. It looks up the gateway node by the DTM
 * tag in the channel reference. It keeps only the DTM children whose comm channel id for that
 * gateway equals the requested channel id. Each kept child becomes a TopologyNode through the
 * shared GetTopologyNode helper.
 */
using System;
using MelmeNix.Runtime.ComponentImplementation.IO;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt.Communication;
using Fdt;
using Fdt.Frame;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents the job that operates on the FDT topology.
    /// </summary>
    internal class GetChildNodesJob : GetXxxNodesJob
    {
        #region Fields

        private ChannelReference _channelReference;

        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="GetChildNodesJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="channelReference">The channel reference.</param>
        public GetChildNodesJob(BaseAspects baseAspects, ChannelReference channelReference)
            : base(baseAspects)
        {
            _channelReference = channelReference;
        }

        #endregion

        #region GetNodesWorkerJob Implementation

        /// <summary>
        /// <see cref="SynchronousCallbackJob.ExecuteImpl"/>
        /// </summary>
        protected override object ExecuteImpl()
        {
            string gatewayTypeId = GuidConverter.GuidToString(_channelReference.DtmSystemTag);
            // FindNodeInternal on the concrete DtmTopology looks the gateway node up by its tag
            // string.
            ITopologyNode node = ((DtmTopology)FrameProject.Topology).FindNodeInternal(gatewayTypeId);
            ITopologyNodeCollection childNodes = node.ChildNodes;
            FdtList<TopologyNode> childList = new FdtList<TopologyNode>();

            if (childNodes != null && childNodes.Count() > 0)
            {
                foreach (ITopologyNode childNode in childNodes)
                {
                    if (childNode is IDTMTopologyNode)
                    {
                        IDTMTopologyNode dtmNode = (IDTMTopologyNode)childNode;
                        // The child is asked for its channel using the gateway's id. For example,
                        // if a gateway has children on channels A and B and A is requested, only
                        // the children on A are kept.
                        string topologyCommChannelId = dtmNode.GetCommChannelID(gatewayTypeId);

                        //Only nodes whose parent matches the given channelId are added to the child list
                        if (topologyCommChannelId == _channelReference.ChannelId)
                        {
                            IDTMListItem listItem = FrameProject.DTMs[dtmNode.NodeID];
                            TopologyNode child = GetTopologyNode(listItem, _channelReference);
                            // GetTopologyNode returns null when no type info can be built for an
                            // item. Such children are left out of the list rather than failing the
                            // whole call.
                            if (child != null)
                            {
                                childList.Add(child);
                            }
                        }
                    }
                }
            }

            var returnValue = new ChildTopologyNodes(childList.GetValidList());

            return returnValue;
        }

        /// <summary>
        /// <see cref="SynchronousCallbackJob.Cleanup"/>
        /// </summary>
        protected override void Cleanup()
        {
            base.Cleanup();

            // Cleared after the base cleanup has already dropped the project and the interop
            // manager.
            _channelReference = null;
        }

        #endregion
    }
}
