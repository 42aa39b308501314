/*
 * Controls diagnosis updates of project nodes. BeginDiagnosisUpdate starts an update over a set of
 * nodes, which may be cyclic. A separate Begin/End pair cancels it. Active with ActiveEvent
 * exposes the current state. Further events cover per-node data, the end of an update cycle, and
 * the point before a node's update starts.
 */
using System;
using JALREFEN.Classes;
using System.Collections.ObjectModel;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// responsible for online data, handle DeviceTypeManagers ... ,
    /// 
    /// </summary>
    public interface IQuaneVelDiagnosis
    {
        System.IAsyncResult BeginCancelDiagnosisUpdate(string invokeid, AsyncCallback callback, object state);

        bool EndCancelDiagnosisUpdate(System.IAsyncResult asyncResult);
 
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> CancelDiagnosisUpdateEvent;

        bool Active { get; }

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> ActiveEvent;

        /// <summary>
        /// minCycleTime has no unit declared here and goes together with cyclicUpdate.
        /// </summary>
        System.IAsyncResult BeginDiagnosisUpdate(string invokeid, 
            										ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelProjectNode> nodes, 
            										Boolean cyclicUpdate, 
            										Int32 minCycleTime, 
            										AsyncCallback callback, 
            										object state);

        bool EndDiagnosisUpdate(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionDiagnosisUpdateArgs> DiagnosisUpdateEvent;

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventDiagnosisDataItemArgs> ProjectNodeDiagnosisUpdateEvent;

        /// <summary>
        /// Its argument type differs from the per-node update event above.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionUpdateCyleFinishArgs> DiagnosisUpdateCycleFinishedEvent;

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventProjectNodeArgs> BeforeStartProjectnodeDiagnosisUpdateEvent;
    }
}
