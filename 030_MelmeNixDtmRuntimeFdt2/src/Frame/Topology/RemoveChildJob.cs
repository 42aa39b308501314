/*
 * Asynchronous job that removes a leaf DTM from the topology under a given parent and then from
 * the project's DTM list. A node that still has child nodes is refused with a logged error and an
 * FdtOperationFailedException, and nothing is removed. The job returns no result.
 */
using System;
using System.Linq;
using Fdt;
using Fdt.Communication;
using JetBrains.Annotations;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class RemoveChildJob : AsynchronousDtmJob
    {
        private readonly Guid nodeId;
        private readonly ChannelReference parent;

        public RemoveChildJob(IBaseAspects aspects, Guid nodeId, ChannelReference parent) 
            : base(aspects)
        {
            this.parent = parent;
            this.nodeId = nodeId;
        }

        protected override void ExecuteImpl()
        {
            string parentDtmTag = GuidConverter.GuidToString(parent.DtmSystemTag);
            string nodeTag = GuidConverter.GuidToString(nodeId);

            ITopology topology = FrameProject.Topology;
            IDTMList dtmList = FrameProject.DTMs;

            // The indexer lookup assumes the node tag exists in AllNodes; only nodes without
            // children can be removed, so whole sub-trees are never deleted here.
            if (topology.AllNodes[nodeTag].ChildNodes.Any())
            {
                string message = DtmRuntimeFdt2Resources.FdtOperationFailedExceptionSubTopologyExists;
                LogEvent(LogEventTypeEnum.Error, message);

                throw new FdtOperationFailedException(message);
            }

            // The node is taken out of the topology under the given parent before its entry is
            // removed from the DTM list.
            topology.RemoveDTM(nodeTag, parentDtmTag, true, true);
            dtmList.RemoveDTM(nodeTag, false);
        }

        protected override object GetResultImpl()
        {
            return null;
        }
    }
}
