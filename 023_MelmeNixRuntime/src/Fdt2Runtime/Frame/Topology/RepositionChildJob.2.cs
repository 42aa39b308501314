/*
 * Moves a child DTM to a new position among the siblings under its parent, then logs a topology
 * event. FrameTopology.BeginRepositionChild queues this job with the calling DTM's own tag as the
 * parent. ExecuteImpl looks up the parent node and finds the child among its DTM children to learn
 * which comm channel the child is attached to. It passes that channel and the new predecessor to
 * RepositionDTM. The log entry is written only after that call returns.
 */
using System;
using System.Linq;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt.Frame;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using MelmeNix.Runtime.ComponentImplementation.IO;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents a job to reposition child DTM.
    /// </summary>
    internal class RepositionChildJob : AsynchronousDtmJob
    {
        #region Fields

        private readonly Guid _dtmSystemTagOfChildToReposition;
        private readonly Guid _dtmSystemTagOfParent;
        private readonly Guid _dtmSystemTagOfNewPredecessor;

        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="RepositionChildJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="dtmSystemTagOfChildToReposition">The DTM system tag of child to be repositioned.</param>
        /// <param name="dtmSystemTagOfParent">The DTM system tag of the parent.</param>
        /// <param name="dtmSystemTagOfNewPredecessor">The DTM system tag of the new predecessor.</param>
        public RepositionChildJob(BaseAspects baseAspects, Guid dtmSystemTagOfChildToReposition, Guid dtmSystemTagOfParent, Guid dtmSystemTagOfNewPredecessor)
            : base(baseAspects)
        {
            _dtmSystemTagOfChildToReposition = dtmSystemTagOfChildToReposition;
            _dtmSystemTagOfParent = dtmSystemTagOfParent;
            _dtmSystemTagOfNewPredecessor = dtmSystemTagOfNewPredecessor;
        }

        #endregion

        #region Overrides

        /// <summary>
        /// <see cref="AsynchronousDtmJob.ExecuteImpl"/>
        /// </summary>
        protected override void ExecuteImpl()
        {
            var systemTagOfChild = GuidConverter.GuidToString(_dtmSystemTagOfChildToReposition);
            var gatewayTypeId = GuidConverter.GuidToString(_dtmSystemTagOfParent);
            // When no predecessor is given, an empty string is sent instead of a converted tag.
            // Any other predecessor is sent as its GuidConverter string.
            var newPredecessor = _dtmSystemTagOfNewPredecessor == Guid.Empty
                                    ? string.Empty
                                    : GuidConverter.GuidToString(_dtmSystemTagOfNewPredecessor);
            ITopology topology = FrameProject.Topology;
            ITopologyNode parentNode = topology.AllNodes[gatewayTypeId];
            // Stays null if the parent is not a DTM node or has no DTM child with the requested
            // id. In that case RepositionDTM receives a null channel id.
            string commChannelId = null;
            if (parentNode is IDTMTopologyNode)
            {
                IDTMTopologyNode dtmNode = (IDTMTopologyNode)parentNode;
                string nodeId = dtmNode.NodeID;
                
                ITopologyNodeCollection childNodes = parentNode.ChildNodes;
                if (childNodes != null && childNodes.Any())
                {
                    // Children are matched by comparing their NodeID string with the child's
                    // converted tag.
                    var query = from node in childNodes where node.NodeID == systemTagOfChild select node;
                    foreach (ITopologyNode node in query)
                    {
                        if (node is IDTMTopologyNode dtmChildNode)
                        {
                            // The child is asked for its channel using the parent's id. The break
                            // stops the loop at the first DTM match.
                            commChannelId = dtmChildNode.GetCommChannelID(nodeId);
                            break;
                        }
                    }
                }
            }

            // The child's tag in the default Guid.ToString form, used only in the log text.
            string tag = _dtmSystemTagOfChildToReposition.ToString();

            topology.RepositionDTM(systemTagOfChild, gatewayTypeId, commChannelId, newPredecessor, true);
            // An absent predecessor appears as NO_PREDECESSOR in the log text. For example, moving
            // the child to the front logs it as repositioned after DTMNO_PREDECESSOR.
            string predecessor = (newPredecessor == string.Empty) ? "NO_PREDECESSOR" : newPredecessor;
            var entry = new TopologyLogEntry(
                LogEventTypeEnum.information,
                TopologyLogEntry.DtmEventType.Repositioned,
                TracingCategory,
                string.Format("\"DTM{0}\" repositioned after \"DTM{1}\" under parent \"DTM{2}\".", tag, predecessor, gatewayTypeId));
            // Reached only when RepositionDTM returned without throwing, so a failed reposition
            // writes no log entry.
            EventLoggingAspect.LogTopologyEvent(entry);
        }

        /// <summary>
        /// <see cref="AsynchronousDtmJob.GetResultImpl"/>
        /// </summary>
        protected override object GetResultImpl()
        {
            return null;
        }
        #endregion
    }
}
