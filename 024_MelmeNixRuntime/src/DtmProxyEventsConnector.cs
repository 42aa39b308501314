/*
 * Forwards the DTM events of one or more IDtmProxyEvents sources to a single DTMProxyEvents
 * target. The constructor fixes the target once, Register subscribes a private handler to every
 * event of a source, and Unregister removes the same handlers again. Each handler calls the
 * target's matching On* method with the arguments it received. Most of them pass the connector
 * itself as sender rather than the source. Because one connector can be registered on several
 * sources, their events all merge into the same target.
 */
namespace MelmeNix.Runtime
{
    /// <summary>
    /// Class for synchronizing two DTMProxyEvents
    /// </summary>
    public class DtmProxyEventsConnector
    {
        /// <summary>
        /// Target of every forwarded event, set once in the constructor and shared by all sources
        /// registered on this connector; the handlers below only ever call its On* methods.
        /// </summary>
        private readonly DTMProxyEvents m_target;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="eventsReceiver">the target of the event synchronization</param>
        public DtmProxyEventsConnector(IDtmProxyEvents eventsReceiver)
        {
            // The explicit cast throws InvalidCastException at construction if the receiver is any
            // other IDtmProxyEvents implementation. A null receiver passes the cast and only fails
            // with a NullReferenceException when the first event is forwarded.
            m_target = (DTMProxyEvents)eventsReceiver;
        }

        /// <summary>
        /// Register for event bubbleing
        /// </summary>
        /// <param name="events">the source of events</param>
        public void Register(IDtmProxyEvents events)
        {
            // Every subscription here needs a matching removal in Unregister. An event added to
            // this list but not to the other stays connected after Unregister and keeps forwarding
            // into the target. Calling Register on several sources makes all of them feed the same
            // target.
            events.DTMStateChanged           += FdtEvents_DTMStateChanged;
            events.DTMChanged                += FdtEvents_DTMChanged;
            events.DTMFunctionChanged        += FdtEvents_DTMFunctionChanged;
            events.DTMParameterChanged       += FdtEvents_DTMParameterChanged;
            events.DTMLockChanged            += FdtEvents_DTMLockChanged;
            events.DTMDownloadFinished       += FdtEvents_DTMDownloadFinished;
            events.DTMUploadFinished         += FdtEvents_DTMUploadFinished;
            events.DTMProgress               += FdtEvents_DTMProgress;
            events.DTMError                  += FdtEvents_DTMError;
            events.DTMPrint                  += FdtEvents_DTMPrint;
            events.DTMNavigation             += FdtEvents_DTMNavigation;
            events.DTMAuditTrailStart        += FdtEvents_DTMAuditTrailStart;
            events.DTMAuditTrail             += FdtEvents_DTMAuditTrail;
            events.DTMAuditTrailEnd          += FdtEvents_DTMAuditTrailEnd;
            events.DTMChannelFunctionChanged += FdtEvents_DTMChannelFunctionChanged;
            events.DTMInstanceDataListChanged+= FdtEvents_DTMInstanceDataListChanged;
            events.DTMDeviceDataListChanged  += FdtEvents_DTMDeviceDataListChanged;
            events.DTMDeviceTypeInfoChanged  += FdtEvents_DTMDeviceTypeInfoChanged;
            // Fdt3.0
            events.DTMFunctionFinished += fdtEvents_DTMFunctionFinished;
            // UI lifecycle events
            events.DTMUiFunctionStarted += fdtEvents_DTMUiFunctionStarted;
            events.DTMUiFunctionOpened += fdtEvents_DTMUiFunctionOpened;
            events.DTMUiFunctionClosed += fdtEvents_DTMUiFunctionClosed;
            // This event carries a single DtmUiFunctionInitializedEventArgs object instead of
            // separate parameters, so its handler has a different signature from the rest.
            events.DtmUiFunctionInitialized += FdtEventsDtmUiFunctionInitialized;

            // ProgressableOperations
            events.DTMProgressOperationStarted += events_DTMProgressOperationStarted;
            events.DTMProgressOperationStopped += events_DTMProgressOperationStopped;
            events.DTMProgressablePeriodEnter  += FdtEvents_DTMProgressablePeriodEnter;
            events.DTMProgressablePeriodLeave  += FdtEvents_DTMProgressablePeriodLeave;
        }

        /// <summary>
        /// Unregister for event bubbleing
        /// </summary>
        /// <param name="events">the source of events</param>
        public void Unregister(IDtmProxyEvents events)
        {
            // Mirrors Register line for line and must be called with the same source object that
            // was registered, since it removes the delegates bound to this connector from that
            // source's events.
            events.DTMStateChanged           -= FdtEvents_DTMStateChanged;
            events.DTMChanged                -= FdtEvents_DTMChanged;
            events.DTMFunctionChanged        -= FdtEvents_DTMFunctionChanged;
            events.DTMParameterChanged       -= FdtEvents_DTMParameterChanged;
            events.DTMLockChanged            -= FdtEvents_DTMLockChanged;
            events.DTMDownloadFinished       -= FdtEvents_DTMDownloadFinished;
            events.DTMUploadFinished         -= FdtEvents_DTMUploadFinished;
            events.DTMProgress               -= FdtEvents_DTMProgress;
            events.DTMError                  -= FdtEvents_DTMError;
            events.DTMPrint                  -= FdtEvents_DTMPrint;
            events.DTMNavigation             -= FdtEvents_DTMNavigation;
            events.DTMAuditTrailStart        -= FdtEvents_DTMAuditTrailStart;
            events.DTMAuditTrail             -= FdtEvents_DTMAuditTrail;
            events.DTMAuditTrailEnd          -= FdtEvents_DTMAuditTrailEnd;
            events.DTMChannelFunctionChanged -= FdtEvents_DTMChannelFunctionChanged;
            events.DTMInstanceDataListChanged-= FdtEvents_DTMInstanceDataListChanged;
            events.DTMDeviceDataListChanged  -= FdtEvents_DTMDeviceDataListChanged;
            events.DTMDeviceTypeInfoChanged  -= FdtEvents_DTMDeviceTypeInfoChanged;
            // Fdt3.0
            events.DTMFunctionFinished -= fdtEvents_DTMFunctionFinished;
            // UI lifecycle events
            events.DTMUiFunctionStarted -= fdtEvents_DTMUiFunctionStarted;
            events.DTMUiFunctionOpened -= fdtEvents_DTMUiFunctionOpened;
            events.DTMUiFunctionClosed -= fdtEvents_DTMUiFunctionClosed;
            events.DtmUiFunctionInitialized -= FdtEventsDtmUiFunctionInitialized;

            // ProgressableOperations
            events.DTMProgressOperationStarted -= events_DTMProgressOperationStarted;
            events.DTMProgressOperationStopped -= events_DTMProgressOperationStopped;
            events.DTMProgressablePeriodEnter  -= FdtEvents_DTMProgressablePeriodEnter;
            events.DTMProgressablePeriodLeave  -= FdtEvents_DTMProgressablePeriodLeave;
        }

        #region Event handlers
        /// <summary>
        /// Like most handlers below, this one ignores its sender argument and passes this connector
        /// instead, so the target can tell several registered sources apart only by dtmHandle.
        /// </summary>
        private void FdtEvents_DTMStateChanged(object sender, string dtmHandle, DTMStateEnum state, CommunicationError error)
        {
            m_target.OnDtmStateChanged(this, dtmHandle, state, error);
        }

        private void FdtEvents_DTMChanged(object sender, string dtmHandle)
        {
            m_target.OnDtmChanged(this, dtmHandle);
        }

        private void FdtEvents_DTMFunctionChanged(object sender, string dtmHandle)
        {
            m_target.OnDtmFunctionChanged(this, dtmHandle);
        }

        private void FdtEvents_DTMChannelFunctionChanged(object sender, string dtmHandle, string function)
        {
            m_target.OnDtmChannelFunctionChanged(this, dtmHandle, function);
        }

        /// <summary>
        /// Progress value, operation text and the cancelable flag are forwarded without any range
        /// check, so whatever the source reports reaches the target unchanged.
        /// </summary>
        private void FdtEvents_DTMProgress(object sender, string dtmHandle, int progress, string operation, bool cancelable)
        {
            m_target.OnDtmProgress(this, dtmHandle, progress, operation, cancelable);
        }

        private void FdtEvents_DTMLockChanged(object sender, string dtmHandle, bool locked, UserInformation lockedByUser)
        {
            m_target.OnDtmLockChanged(this, dtmHandle, locked, lockedByUser);
        }

        /// <summary>
        /// Unlike the other handlers, the two progress-operation handlers pass the original sender
        /// on, so the target sees the source object here and not the connector.
        /// </summary>
        private void events_DTMProgressOperationStopped(object sender, string dtmHandle)
        {
            m_target.OnDTMProgressOperationStopped(sender, dtmHandle);
        }

        private void events_DTMProgressOperationStarted(object sender, string dtmHandle)
        {
            m_target.OnDTMProgressOperationStarted(sender, dtmHandle);
        }

        private void FdtEvents_DTMProgressablePeriodEnter(object sender, string dtmHandle)
        {
            m_target.OnDTMProgressablePeriodEnter(this, dtmHandle);
        }

        private void FdtEvents_DTMProgressablePeriodLeave(object sender, string dtmHandle)
        {
            m_target.OnDTMProgressablePeriodLeave(this, dtmHandle);
        }

        private void FdtEvents_DTMParameterChanged(object sender, string dtmHandle)
        {
            m_target.OnDtmParameterChanged(this, dtmHandle);
        }

        private void FdtEvents_DTMDownloadFinished(object sender, string dtmHandle, bool success)
        {
            m_target.OnDtmDownloadFinished(this, dtmHandle, success);
        }

        private void FdtEvents_DTMUploadFinished(object sender, string dtmHandle, bool success)
        {
            m_target.OnDtmUploadFinished(this, dtmHandle, success);
        }

        private void FdtEvents_DTMError(object sender, string dtmHandle, string message)
        {
            m_target.OnDtmError(this, dtmHandle, message);
        }

        private void FdtEvents_DTMPrint(object sender, string dtmHandle, string report)
        {
            m_target.OnDtmPrint(this, dtmHandle, report);
        }

        private void FdtEvents_DTMNavigation(object sender, string dtmHandle)
        {
            m_target.OnDtmNavigation(this, dtmHandle);
        }

        private void FdtEvents_DTMAuditTrailStart(object sender, string dtmHandle)
        {
            m_target.OnDtmAuditTrailStart(this, dtmHandle);
        }

        private void FdtEvents_DTMAuditTrail(object sender, string dtmHandle, string message)
        {
            m_target.OnDtmAuditTrail(this, dtmHandle, message);
        }

        private void FdtEvents_DTMAuditTrailEnd(object sender, string dtmHandle)
        {
            m_target.OnDtmAuditTrailEnd(this, dtmHandle);
        }

        private void FdtEvents_DTMInstanceDataListChanged(object sender, string dtmHandle)
        {
            m_target.OnDtmInstanceDataListChanged(this, dtmHandle);
        }

        private void FdtEvents_DTMDeviceDataListChanged(object sender, string dtmHandle)
        {
            m_target.OnDtmDeviceDataListChanged(this, dtmHandle);
        }

        private void FdtEvents_DTMDeviceTypeInfoChanged(object sender, string dtmHandle)
        {
            m_target.OnDtmDeviceTypeInfoChanged(this, dtmHandle);
        }

        /// <summary>
        /// Forwards the function name, the success flag and the FunctionResult object exactly as
        /// the source delivered them.
        /// </summary>
        private void fdtEvents_DTMFunctionFinished(object sender, string dtmHandle, string function, bool successful, Fdt.Dtm.Functions.FunctionResult result)
        {
            m_target.OnDtmFunctionFinished(this, dtmHandle, function, successful, result);
        }

        private void fdtEvents_DTMUiFunctionStarted(object sender, string dtmHandle, string function)
        {
            m_target.OnDtmUiFunctionStarted(this, dtmHandle, function);
        }

        private void fdtEvents_DTMUiFunctionOpened(object sender, string dtmHandle, string function)
        {
            m_target.OnDtmUiFunctionOpened(this, dtmHandle, function);
        }

        private void fdtEvents_DTMUiFunctionClosed(object sender, string dtmHandle, string function)
        {
            m_target.OnDtmUiFunctionClosed(this, dtmHandle, function);
        }

        /// <summary>
        /// The event-args object is handed on as the same reference, so the target and its
        /// subscribers see the instance the source raised, including any later changes made to it.
        /// </summary>
        private void FdtEventsDtmUiFunctionInitialized(object sender, DtmUiFunctionInitializedEventArgs e)
        {
            m_target.OnDtmUiFunctionInitialized(this, e);
        }

        #endregion
    }
}
