/*
 * Removes a childless DTM from the frame. It is removed first from the topology under its parent,
 * then from the project's DTM list. A DTM that still has child nodes is refused.
 */
using System;
using System.Linq;
using Fdt;
using Fdt.Communication;
using Fdt.Frame;
using MelmeNix.Runtime;
using DtmRuntimeFdt3Resources = MelmeNix.DtmRuntime.Fdt3.Resources.DtmRuntimeFdt3Resources;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    internal class RemoveChildJob : AsynchronousDtmJob
    {
        private readonly Guid _dtmSystemTag;

        private readonly ChannelReference _parent;

        public RemoveChildJob(IBaseAspects baseAspects, Guid dtmSystemTag, ChannelReference parent)
            : base(baseAspects)
        {
            _parent = parent;
            _dtmSystemTag = dtmSystemTag;
        }

        protected override void ExecuteImpl()
        {
            var parent = GuidConverter.GuidToString(_parent.DtmSystemTag);

            var dtmSystemTag = GuidConverter.GuidToString(_dtmSystemTag);

            var topology = FrameProject.Topology;

            //get list object to remove DTM not only from Topology but also from DTMs list
            IDTMList dtms = FrameProject.DTMs;

            // The DTM's own topology node must have no children, or removing it would orphan a
            // subtree. In that case a warning is logged and the job throws before anything
            // changes.
            if (topology.AllNodes[dtmSystemTag].ChildNodes.Any())
            {
                var sMessage = DtmRuntimeFdt3Resources.FdtOperationFailedExceptionSubTopologyExists;
                this.LogEvent(LogEventTypeEnum.Warning, sMessage);
                throw new FdtOperationFailedException(sMessage);
            }

            // Topology removal runs first; if it throws, the DTM list is left unchanged.
            topology.RemoveDTM(dtmSystemTag, parent, true, true);
            dtms.RemoveDTM(dtmSystemTag, false);
        }

        protected override object GetResultImpl()
        {
            return null;
        }
    }
}
