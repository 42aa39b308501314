/*
 * Moves a child DTM to a new place among its parent's children. It converts the three system tags
 * to the topology's string IDs and calls RepositionDTM. An empty predecessor tag is passed on as
 * null rather than as an ID. Any failure of RepositionDTM propagates out of the job.
 */
using System;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{

    internal class RepositionChildJob : AsynchronousDtmJob
    {
        #region Fields

        private readonly Guid                _dtmSystemTagOfChildToReposition;
        private readonly Guid                _dtmSystemTagOfParent;
        private readonly Guid                _dtmSystemTagOfNewPredecessor;

        #endregion

        #region Ctor

        public RepositionChildJob(BaseAspects baseAspects, Guid dtmSystemTagOfChildToReposition, Guid dtmSystemTagOfParent, Guid dtmSystemTagOfNewPredecessor) : base(baseAspects)
        {
            _dtmSystemTagOfChildToReposition  = dtmSystemTagOfChildToReposition;
            _dtmSystemTagOfParent             = dtmSystemTagOfParent;
            _dtmSystemTagOfNewPredecessor     = dtmSystemTagOfNewPredecessor;
        }

        #endregion

        #region Job

        protected override void ExecuteImpl()
        {
            string shortIdToReposition    = ComponentImplementation.Utilities.GuidConverter.GuidToString(_dtmSystemTagOfChildToReposition);
            string shortIdOfParent        = ComponentImplementation.Utilities.GuidConverter.GuidToString(_dtmSystemTagOfParent);
            // Guid.Empty becomes null here, not an empty string, so RepositionDTM receives null
            // when no predecessor is given.
            string shortIdOfNewPredecessor = _dtmSystemTagOfNewPredecessor == Guid.Empty ? null : ComponentImplementation.Utilities.GuidConverter.GuidToString(_dtmSystemTagOfNewPredecessor);

            ITopology topology = FrameProject.Topology;
            // this operation may throw an exception
            topology.RepositionDTM(shortIdToReposition, shortIdOfParent, shortIdOfNewPredecessor, true);
        }

        #endregion
    }
}
