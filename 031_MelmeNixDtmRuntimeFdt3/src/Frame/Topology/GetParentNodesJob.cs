using System;
using System.Linq;
using Fdt;
using Fdt.Frame;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    /// <summary>
    /// The parents of a DTM's node (null when the node is unknown or has none); the first parent that is an FDT 3 DTM
    /// is the primary one. (As the FDT 2 runtime's GetParentNodesJob.)
    /// </summary>
    internal class GetParentNodesJob : GetXxxNodesJob
    {
        private readonly Guid mDtmSystemTag;

        public GetParentNodesJob(IBaseAspects baseAspects, Guid dtmSystemTag)
            : base(baseAspects)
        {
            mDtmSystemTag = dtmSystemTag;
        }

        protected override object ExecuteImpl()
        {
            IDtmRuntimeTopologyNode node = FrameProject.RuntimeTopology.FindNodeWithPreliminary(GuidConverter.GuidToString(mDtmSystemTag));
            if (node == null || node.ParentNodes == null || !node.ParentNodes.Any())
            {
                return null;
            }

            var result = new ParentTopologyNodes();
            var parentNodes = new FdtList<TopologyNode>();
            foreach (ITopologyNode parent in node.ParentNodes)
            {
                TopologyNode topologyNode = GetTopologyNode(FrameProject.RuntimeDtmList[parent.SystemTag], null);
                if (topologyNode != null)
                {
                    parentNodes.Add(topologyNode);
                    if (result.PrimaryParent == Guid.Empty)
                    {
                        result.PrimaryParent = parent.SystemTag;
                    }
                }
            }

            result.TopologyNodes = parentNodes.GetValidList();
            return result;
        }
    }
}
