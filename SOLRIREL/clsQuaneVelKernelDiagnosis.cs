/*
 * Runs one pass over the given project nodes. Each node's device object is asked for its diagnosis
 * state, which is stored on the node with a time and reported per node; an event then reports the
 * whole pass. While the pass runs, Active is true, and ActiveEvent announces both the start and
 * the end. The Begin method does all the work before it returns, and EndDiagnosisUpdate reads the
 * bool result, which is false when any device object failed.
 */
using System;
using System.Collections.ObjectModel;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using SOLRIREL.Catalogue;
using SOLRIREL.Clipboard;
using SOLRIREL.Database;
using SOLRIREL.General;
using SOLRIREL.Log;
using SOLRIREL.Plant;
using SOLRIREL.Project;

namespace SOLRIREL
{
    /// <summary>
    /// The device state scan: each node's device object reads the diagnosis state of its device;
    /// the node keeps the last state read.
    /// </summary>
    public partial class clsQuaneVelKernel : IQuaneVelDiagnosis
    {
        /// <summary>
        /// Only SetDiagnosisActive writes this, so each change is followed by ActiveEvent.
        /// </summary>
        private bool m_DiagnosisActive = false;

        public bool Active { get { return m_DiagnosisActive; } }

        public event EventHandler<QuaneVelEventBaseArgs> ActiveEvent;
        public event EventHandler<QuaneVelEventActionDiagnosisUpdateArgs> DiagnosisUpdateEvent;
        public event EventHandler<QuaneVelEventDiagnosisDataItemArgs> ProjectNodeDiagnosisUpdateEvent;
        public event EventHandler<QuaneVelEventActionUpdateCyleFinishArgs> DiagnosisUpdateCycleFinishedEvent;
        public event EventHandler<QuaneVelEventProjectNodeArgs> BeforeStartProjectnodeDiagnosisUpdateEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> CancelDiagnosisUpdateEvent;

        public IAsyncResult BeginDiagnosisUpdate(string invokeid, ReadOnlyCollection<IQuaneVelProjectNode> nodes, bool cyclicUpdate, int minCycleTime, AsyncCallback callback, object state)
        {
            bool res = true;
            SetDiagnosisActive(true);
            try
            {
                foreach (IQuaneVelProjectNode node in nodes)
                {
                    // Nodes are looked up by Id in the current project. A null node, or an Id the
                    // project no longer has, is skipped without any event.
                    clsProjectNode prjnode = node == null ? null : m_Project.GetNode(node.Id);
                    if (prjnode == null) continue;

                    BeforeStartProjectnodeDiagnosisUpdateEvent?.Invoke(this, new QuaneVelEventProjectNodeArgs(prjnode));
                    // NOT_SUPPORTED stays for a node without a device object and for one whose
                    // device object throws, and it is stored like any state that was read.
                    QuaneVelEnumProjectNodeDiagnosisState diagstate = QuaneVelEnumProjectNodeDiagnosisState.NOT_SUPPORTED;
                    IQuaneVelDeviceObjectInt devobj = prjnode.DeviceObject;
                    if (devobj != null)
                    {
                        try
                        {
                            diagstate = devobj.EndGetDiagnosis(devobj.BeginGetDiagnosis(invokeid, prjnode, null, null));
                        }
                        catch (Exception ex)
                        {
                            res = false;
                            AddError(prjnode, ex.Message);
                        }
                    }
                    // One timestamp serves both the node and the event, so the two agree.
                    DateTime timestamp = DateTime.Now;
                    prjnode.SetDiagnosis(diagstate, timestamp);
                    ProjectNodeDiagnosisUpdateEvent?.Invoke(this, new QuaneVelEventDiagnosisDataItemArgs(new QuaneVelDiagnosisDataItem(prjnode, diagstate, timestamp)));
                }
            }
            finally
            {
                // The finally block resets Active even when a handler or lookup throws; in that
                // case DiagnosisUpdateEvent is not raised.
                SetDiagnosisActive(false);
            }
            // cyclicUpdate and minCycleTime are only passed on in the event; this method runs a
            // single pass.
            DiagnosisUpdateEvent?.Invoke(this, new QuaneVelEventActionDiagnosisUpdateArgs(invokeid, res, null, nodes, cyclicUpdate, minCycleTime));
            return clsAsyncAction.Completed(res, callback, state);
        }

        public bool EndDiagnosisUpdate(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginCancelDiagnosisUpdate(string invokeid, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndCancelDiagnosisUpdate(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        private void SetDiagnosisActive(bool active)
        {
            m_DiagnosisActive = active;
            // The args carry no value; handlers read Active, which is already set.
            ActiveEvent?.Invoke(this, new QuaneVelEventBaseArgs());
        }
    }
}
