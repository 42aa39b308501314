/*
 * Relays every event of a container's IDtmProxyEvents through this proxy's own DTMProxyEvents,
 * with this proxy as the sender in place of the container. RegisterForDtmContainerEvents attaches
 * one private handler per container event. UnregisterFromDtmContainerEvents detaches the same
 * handlers, so the two calls are meant to be paired for each container events object. Each handler
 * passes its arguments on unchanged, except for the sender. OnDtmParameterChanged is the one
 * virtual relay, so derived proxies can act on parameter changes. OnDisposed raises the disposed
 * event on the proxy's own events.
 */
using Fdt.Dtm.Functions;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime
{
    public abstract class DtmProxyBase : BaseAspects
    {
        /// <summary>
        /// Created once in the constructor and exposed through Events. It is the single target
        /// every relay handler raises on.
        /// </summary>
        protected readonly DTMProxyEvents _dtmProxyEvents;

        protected DtmProxyBase(IBaseAspects baseAspects):base(baseAspects)
        {
            _dtmProxyEvents = new DTMProxyEvents();
        }

        /// <summary>
        /// This is virtual, so a derived proxy may expose a different events object than the one
        /// the relays raise on.
        /// </summary>
        public virtual IDtmProxyEvents Events => _dtmProxyEvents;

        /// <summary>
        /// Each subscription stores a delegate to this proxy in the container's events. The proxy
        /// therefore stays reachable and keeps relaying until UnregisterFromDtmContainerEvents
        /// runs. Calling Register twice for the same container attaches every handler twice, so
        /// each event is then relayed twice.
        /// </summary>
        protected void RegisterForDtmContainerEvents(IDtmProxyEvents containerEvents)
        {
            containerEvents.DTMStateChanged += DtmContainerEvents_DTMStateChanged;
            containerEvents.DTMChanged += DtmContainerEvents_DTMChanged;
            containerEvents.DTMFunctionChanged += DtmContainerEvents_DTMFunctionChanged;
            // Parameter changes go through the virtual OnDtmParameterChanged, not a private
            // handler. An override that does not call the base stops parameter changes from
            // reaching subscribers of this proxy.
            containerEvents.DTMParameterChanged += OnDtmParameterChanged;
            containerEvents.DTMLockChanged += DtmContainerEvents_DTMLockChanged;
            containerEvents.DTMDownloadFinished += DtmContainerEvents_DTMDownloadFinished;
            containerEvents.DTMUploadFinished += DtmContainerEvents_DTMUploadFinished;
            containerEvents.DTMProgress += DtmContainerEvents_DTMProgress;
            containerEvents.DTMError += DtmContainerEvents_DTMError;
            containerEvents.DTMPrint += DtmContainerEvents_DTMPrint;
            containerEvents.DTMNavigation += DtmContainerEvents_DTMNavigation;
            containerEvents.DTMAuditTrailStart += DtmContainerEvents_DTMAuditTrailStart;
            containerEvents.DTMAuditTrail += DtmContainerEvents_DTMAuditTrail;
            containerEvents.DTMAuditTrailEnd += DtmContainerEvents_DTMAuditTrailEnd;
            containerEvents.DTMChannelFunctionChanged += DtmContainerEvents_DTMChannelFunctionChanged;
            containerEvents.DTMInstanceDataListChanged += DtmContainerEvents_DTMInstanceDataListChanged;
            containerEvents.DTMDeviceDataListChanged += DtmContainerEvents_DTMDeviceDataListChanged;
            containerEvents.DTMDeviceTypeInfoChanged += DtmContainerEvents_DTMDeviceTypeInfoChanged;
            containerEvents.DTMFunctionFinished += DtmContainerEvents_DTMFunctionFinished;
            containerEvents.DTMUiFunctionStarted += DtmContainerEvents_DTMUiFunctionStarted;
            containerEvents.DTMUiFunctionOpened += DtmContainerEvents_DTMUiFunctionOpened;
            containerEvents.DTMUiFunctionClosed += DtmContainerEvents_DTMUiFunctionClosed;
            containerEvents.DtmUiFunctionInitialized += DtmContainerEvents_DtmUiFunctionInitialized;
            containerEvents.DTMProgressOperationStarted += DtmContainerEvents_DTMProgressOperationStarted;
            containerEvents.DTMProgressOperationStopped += DtmContainerEvents_DTMProgressOperationStopped;
            containerEvents.DTMProgressablePeriodEnter += DtmContainerEvents_DTMProgressablePeriodEnter;
            containerEvents.DTMProgressablePeriodLeave += DtmContainerEvents_DTMProgressablePeriodLeave;
        }

        /// <summary>
        /// Removes exactly the delegates that Register added. It should be given the same events
        /// object; removing from another object leaves the original subscriptions in place.
        /// </summary>
        protected void UnregisterFromDtmContainerEvents(IDtmProxyEvents containerEvents)
        {
            containerEvents.DTMStateChanged -= DtmContainerEvents_DTMStateChanged;
            containerEvents.DTMChanged -= DtmContainerEvents_DTMChanged;
            containerEvents.DTMFunctionChanged -= DtmContainerEvents_DTMFunctionChanged;
            containerEvents.DTMParameterChanged -= OnDtmParameterChanged;
            containerEvents.DTMLockChanged -= DtmContainerEvents_DTMLockChanged;
            containerEvents.DTMDownloadFinished -= DtmContainerEvents_DTMDownloadFinished;
            containerEvents.DTMUploadFinished -= DtmContainerEvents_DTMUploadFinished;
            containerEvents.DTMProgress -= DtmContainerEvents_DTMProgress;
            containerEvents.DTMError -= DtmContainerEvents_DTMError;
            containerEvents.DTMPrint -= DtmContainerEvents_DTMPrint;
            containerEvents.DTMNavigation -= DtmContainerEvents_DTMNavigation;
            containerEvents.DTMAuditTrailStart -= DtmContainerEvents_DTMAuditTrailStart;
            containerEvents.DTMAuditTrail -= DtmContainerEvents_DTMAuditTrail;
            containerEvents.DTMAuditTrailEnd -= DtmContainerEvents_DTMAuditTrailEnd;
            containerEvents.DTMChannelFunctionChanged -= DtmContainerEvents_DTMChannelFunctionChanged;
            containerEvents.DTMInstanceDataListChanged -= DtmContainerEvents_DTMInstanceDataListChanged;
            containerEvents.DTMDeviceDataListChanged -= DtmContainerEvents_DTMDeviceDataListChanged;
            containerEvents.DTMDeviceTypeInfoChanged -= DtmContainerEvents_DTMDeviceTypeInfoChanged;
            containerEvents.DTMFunctionFinished -= DtmContainerEvents_DTMFunctionFinished;
            containerEvents.DTMUiFunctionStarted -= DtmContainerEvents_DTMUiFunctionStarted;
            containerEvents.DTMUiFunctionOpened -= DtmContainerEvents_DTMUiFunctionOpened;
            containerEvents.DTMUiFunctionClosed -= DtmContainerEvents_DTMUiFunctionClosed;
            containerEvents.DtmUiFunctionInitialized -= DtmContainerEvents_DtmUiFunctionInitialized;
            containerEvents.DTMProgressOperationStarted -= DtmContainerEvents_DTMProgressOperationStarted;
            containerEvents.DTMProgressOperationStopped -= DtmContainerEvents_DTMProgressOperationStopped;
            containerEvents.DTMProgressablePeriodEnter -= DtmContainerEvents_DTMProgressablePeriodEnter;
            containerEvents.DTMProgressablePeriodLeave -= DtmContainerEvents_DTMProgressablePeriodLeave;
        }

        /// <summary>
        /// Raises the disposed event on this proxy's own events with this proxy as sender. It does
        /// not detach container subscriptions; that needs UnregisterFromDtmContainerEvents.
        /// </summary>
        protected void OnDisposed()
        {
            _dtmProxyEvents.OnDisposed(this);
        }

        /// <summary>
        /// The state is relayed with the container's last operation error, so subscribers see the
        /// failure that came with the state change.
        /// </summary>
        void DtmContainerEvents_DTMStateChanged(object sender, string dtmId, DTMStateEnum dtmState, CommunicationError lastOperationError)
        {
            _dtmProxyEvents.OnDtmStateChanged(this, dtmId, dtmState, lastOperationError);
        }

        /// <summary>
        /// Progress operation started and stopped are relayed as separate events, each in the order
        /// the container raises them.
        /// </summary>
        void DtmContainerEvents_DTMProgressOperationStopped(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDTMProgressOperationStopped(this, dtmId);
        }

        void DtmContainerEvents_DTMProgressOperationStarted(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDTMProgressOperationStarted(this, dtmId);
        }

        /// <summary>
        /// Entering and leaving a progressable period are relayed as separate events, each in the
        /// order the container raises them.
        /// </summary>
        void DtmContainerEvents_DTMProgressablePeriodEnter(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDTMProgressablePeriodEnter(this, dtmId);
        }

        void DtmContainerEvents_DTMProgressablePeriodLeave(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDTMProgressablePeriodLeave(this, dtmId);
        }

        /// <summary>
        /// The dtmId from the container is passed on unchanged in this and every other handler;
        /// only the sender becomes this proxy.
        /// </summary>
        void DtmContainerEvents_DTMChanged(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDtmChanged(this, dtmId);
        }

        void DtmContainerEvents_DTMFunctionChanged(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDtmFunctionChanged(this, dtmId);
        }

        /// <summary>
        /// Protected virtual so a derived proxy can react to parameter changes before or instead of
        /// relaying them.
        /// </summary>
        protected virtual void OnDtmParameterChanged(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDtmParameterChanged(this, dtmId);
        }

        /// <summary>
        /// The lock state is relayed together with the user information the container supplied.
        /// </summary>
        void DtmContainerEvents_DTMLockChanged(object sender, string dtmId, bool lockState, Runtime.UserInformation user)
        {
            _dtmProxyEvents.OnDtmLockChanged(this, dtmId, lockState, user);
        }

        /// <summary>
        /// The ok flag is passed on as received; the handler does not check it.
        /// </summary>
        void DtmContainerEvents_DTMDownloadFinished(object sender, string dtmId, bool ok)
        {
            _dtmProxyEvents.OnDtmDownloadFinished(this, dtmId, ok);
        }

        void DtmContainerEvents_DTMUploadFinished(object sender, string dtmId, bool ok)
        {
            _dtmProxyEvents.OnDtmUploadFinished(this, dtmId, ok);
        }

        /// <summary>
        /// The percentage, text and stop flag are relayed unchanged; no range check is made on the
        /// percentage.
        /// </summary>
        void DtmContainerEvents_DTMProgress(object sender, string dtmId, int percentage, string text, bool stop)
        {
            _dtmProxyEvents.OnDtmProgress(this, dtmId, percentage, text, stop);
        }

        void DtmContainerEvents_DTMError(object sender, string dtmId, string errorMessage)
        {
            _dtmProxyEvents.OnDtmError(this, dtmId, errorMessage);
        }

        void DtmContainerEvents_DTMPrint(object sender, string dtmId, string printContent)
        {
            _dtmProxyEvents.OnDtmPrint(this, dtmId, printContent);
        }

        void DtmContainerEvents_DTMNavigation(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDtmNavigation(this, dtmId);
        }

        /// <summary>
        /// Audit trail start, entry and end each arrive as separate events and are relayed one by
        /// one, in the order the container raises them.
        /// </summary>
        void DtmContainerEvents_DTMAuditTrailStart(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDtmAuditTrailStart(this, dtmId);
        }

        void DtmContainerEvents_DTMAuditTrail(object sender, string dtmId, string auditTrail)
        {
            _dtmProxyEvents.OnDtmAuditTrail(this, dtmId, auditTrail);
        }

        void DtmContainerEvents_DTMAuditTrailEnd(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDtmAuditTrailEnd(this, dtmId);
        }

        /// <summary>
        /// The channel id is relayed with the dtmId, so subscribers can tell which channel's
        /// function changed.
        /// </summary>
        void DtmContainerEvents_DTMChannelFunctionChanged(object sender, string dtmId, string channelId)
        {
            _dtmProxyEvents.OnDtmChannelFunctionChanged(this, dtmId, channelId);
        }

        void DtmContainerEvents_DTMInstanceDataListChanged(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDtmInstanceDataListChanged(this, dtmId);
        }

        void DtmContainerEvents_DTMDeviceDataListChanged(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDtmDeviceDataListChanged(this, dtmId);
        }

        void DtmContainerEvents_DTMDeviceTypeInfoChanged(object sender, string dtmId)
        {
            _dtmProxyEvents.OnDtmDeviceTypeInfoChanged(this, dtmId);
        }

        /// <summary>
        /// The function id, sync-data flag and FunctionResult object are relayed exactly as
        /// received.
        /// </summary>
        void DtmContainerEvents_DTMFunctionFinished(object sender, string dtmId, string functionId, bool hasSyncData, FunctionResult functionResult)
        {
            _dtmProxyEvents.OnDtmFunctionFinished(this, dtmId, functionId, hasSyncData, functionResult);
        }

        /// <summary>
        /// Started, opened and closed for UI functions are relayed as three separate events, each
        /// carrying the function id.
        /// </summary>
        void DtmContainerEvents_DTMUiFunctionStarted(object sender, string dtmId, string functionId)
        {
            _dtmProxyEvents.OnDtmUiFunctionStarted(this, dtmId, functionId);
        }

        void DtmContainerEvents_DTMUiFunctionOpened(object sender, string dtmId, string functionId)
        {
            _dtmProxyEvents.OnDtmUiFunctionOpened(this, dtmId, functionId);
        }

        void DtmContainerEvents_DTMUiFunctionClosed(object sender, string dtmId, string functionId)
        {
            _dtmProxyEvents.OnDtmUiFunctionClosed(this, dtmId, functionId);
        }

        /// <summary>
        /// This is the only relay that takes an event-args object, and it passes that same object
        /// on, not a copy.
        /// </summary>
        void DtmContainerEvents_DtmUiFunctionInitialized(object sender, DtmUiFunctionInitializedEventArgs e)
        {
            _dtmProxyEvents.OnDtmUiFunctionInitialized(this, e);
        }
    }
}
