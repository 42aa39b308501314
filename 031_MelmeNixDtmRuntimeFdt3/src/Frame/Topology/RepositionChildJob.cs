/*
 * The three system tags are converted to the string IDs the project topology uses, and
 * RepositionDTM is called with them. An empty predecessor tag is passed as null. The job produces
 * no value, so GetResultImpl returns null.
 */
using System;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    /// <summary>
    /// Moves a child of the DTM behind another child (or first). (As the FDT 2 runtime's
    /// RepositionChildJob.)
    /// </summary>
    internal class RepositionChildJob : AsynchronousDtmJob
    {
        private readonly Guid mChildSystemTag;
        private readonly Guid mParentSystemTag;
        private readonly Guid mPredecessorSystemTag;

        public RepositionChildJob(IBaseAspects baseAspects, Guid childSystemTag, Guid parentSystemTag, Guid predecessorSystemTag)
            : base(baseAspects)
        {
            mChildSystemTag = childSystemTag;
            mParentSystemTag = parentSystemTag;
            mPredecessorSystemTag = predecessorSystemTag;
        }

        protected override void ExecuteImpl()
        {
            string predecessor = mPredecessorSystemTag == Guid.Empty ? null : GuidConverter.GuidToString(mPredecessorSystemTag);
            FrameProject.Topology.RepositionDTM(GuidConverter.GuidToString(mChildSystemTag), GuidConverter.GuidToString(mParentSystemTag), predecessor, true);
        }

        protected override object GetResultImpl()
        {
            return null;
        }
    }
}
