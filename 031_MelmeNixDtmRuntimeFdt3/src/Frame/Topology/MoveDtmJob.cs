/*
 * Moves a DTM in the frame topology from one parent channel to another. Every Guid is converted to
 * a string first. The node id is optional. The job returns no result.
 */
using System;

using Fdt.Communication;
using Fdt.Frame;

using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    internal class MoveDtmJob : AsynchronousDtmJob
    {
        #region Fields

        private readonly Guid _dtmSystemTag;

        private readonly ChannelReference _from;

        private readonly string _nodeId;

        private readonly ChannelReference _to;

        #endregion

        public MoveDtmJob(IBaseAspects baseAspects, Guid dtmSystemTag, ChannelReference from, ChannelReference to, Guid nodeId)
            : base(baseAspects)
        {
            _dtmSystemTag = dtmSystemTag;
            _from = from;
            _to = to;
            // Guid.Empty means no node id and becomes an empty string; any other value is
            // converted.
            _nodeId = nodeId == Guid.Empty ? string.Empty : GuidConverter.GuidToString(nodeId);
        }

        protected override void ExecuteImpl()
        {
            var fromParent = GuidConverter.GuidToString(_from.DtmSystemTag);
            var toParent = GuidConverter.GuidToString(_to.DtmSystemTag);

            var dtmSystemTag = GuidConverter.GuidToString(_dtmSystemTag);
            // The destination channel comes from _to alone; for the source, only its parent tag is
            // passed.
            FrameProject.Topology.MoveDTM(dtmSystemTag, fromParent, toParent, _to.ChannelId, _nodeId, true);
        }

        protected override object GetResultImpl()
        {
            return null;
        }
    }
}
