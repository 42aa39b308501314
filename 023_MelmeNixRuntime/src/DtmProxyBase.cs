using System;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime.FdtInterop;
using Fdt.FrameComponent.Utilities;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Proxy class which acts as the min design. It implements the members of the layer on which the design runs. It provides also the forwarded methods and events of the containers.
    /// </summary>
    internal abstract class DtmProxyBase : BaseAspects
    {
        /// <summary>
        /// This is the container for all events. Each design can be subscribed to this object in order
        /// to get informed about Dtm notifications.
        /// </summary>
        private readonly DTMProxyEvents _dtmProxyEvents;

        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="DtmProxyBase" /> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        protected DtmProxyBase(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // One events object exists per proxy and is created before any container registration,
            // so forwarding handlers never find it null.
            _dtmProxyEvents = new DTMProxyEvents();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the DTM events.
        /// </summary>
        /// <value>The events.</value>
        public virtual DTMProxyEvents Events
        {
            get
            {
                // Overrides can return a different events object; every forwarding handler below
                // raises its event through this property, not through the field.
                return _dtmProxyEvents;
            }
        }

        #endregion

        /// <summary>
        /// Registers the child DTM proxy for definined DTM container events.
        /// </summary>
        /// <param name="containerEvents">The container events.</param>
        protected void RegisterForDtmContainerEvents(DTMProxyEvents containerEvents)
        {
            // The handler list must stay in step with UnregisterFromDtmContainerEvents; a handler
            // left registered keeps this proxy reachable from the container's events object.
            containerEvents.DTMStateChanged += OnDtmStateChanged;
            // Calling this twice for the same container subscribes each handler twice, and every
            // notification is then forwarded twice.
            containerEvents.DTMChanged += OnDtmChanged;
            containerEvents.DTMFunctionChanged += OnDtmFunctionChanged;
            containerEvents.DTMParameterChanged += OnDtmParameterChanged;
            containerEvents.DTMLockChanged += OnDtmLockChanged;
            containerEvents.DTMDownloadFinished += OnDtmDownloadFinished;
            containerEvents.DTMUploadFinished += OnDtmUploadFinished;
            containerEvents.DTMProgress += OnDtmProgress;
            containerEvents.DTMError += OnDtmError;
            containerEvents.DTMPrint += OnDtmPrint;
            containerEvents.DTMNavigation += OnDtmNavigation;
            containerEvents.DTMAuditTrailStart += OnDtmAuditTrailStart;
            containerEvents.DTMAuditTrail += OnDtmAuditTrail;
            containerEvents.DTMAuditTrailEnd += OnDtmAuditTrailEnd;
            containerEvents.DTMChannelFunctionChanged += OnDtmChannelFunctionChanged;
            containerEvents.DTMInstanceDataListChanged += OnDtmInstanceDataListChanged;
            containerEvents.DTMDeviceDataListChanged += OnDtmDeviceDataListChanged;
            containerEvents.DTMDeviceTypeInfoChanged += OnDtmDeviceTypeInfoChanged;
            containerEvents.DTMFunctionFinished += OnDtmFunctionFinished;
            containerEvents.DTMUiFunctionStarted += OnDtmUiFunctionStarted;
            containerEvents.DTMUiFunctionOpened += OnDtmUiFunctionOpened;
            containerEvents.DTMUiFunctionClosed += OnDtmUiFunctionClosed;
            containerEvents.DtmUiFunctionInitialized += OnDtmUiFunctionInitialized;
            containerEvents.DTMProgressOperationStarted += OnDtmProgressOperationStarted;
            containerEvents.DTMProgressOperationStopped += OnDtmProgressOperationStopped;
            containerEvents.DTMProgressablePeriodEnter += OnDtmProgressablePeriodEnter;
            containerEvents.DTMProgressablePeriodLeave += OnDtmProgressablePeriodLeave;
        }

        /// <summary>
        /// Unregisters from all DTM container events.
        /// </summary>
        /// <param name="containerEvents">The container events.</param>
        protected void UnregisterFromDtmContainerEvents(DTMProxyEvents containerEvents)
        {
            // The list must mirror RegisterForDtmContainerEvents exactly, so that the proxy is not
            // kept alive and does not go on relaying after it is detached.
            containerEvents.DTMStateChanged -= OnDtmStateChanged;
            containerEvents.DTMChanged -= OnDtmChanged;
            containerEvents.DTMFunctionChanged -= OnDtmFunctionChanged;
            containerEvents.DTMParameterChanged -= OnDtmParameterChanged;
            containerEvents.DTMLockChanged -= OnDtmLockChanged;
            containerEvents.DTMDownloadFinished -= OnDtmDownloadFinished;
            containerEvents.DTMUploadFinished -= OnDtmUploadFinished;
            containerEvents.DTMProgress -= OnDtmProgress;
            containerEvents.DTMError -= OnDtmError;
            containerEvents.DTMPrint -= OnDtmPrint;
            containerEvents.DTMNavigation -= OnDtmNavigation;
            containerEvents.DTMAuditTrailStart -= OnDtmAuditTrailStart;
            containerEvents.DTMAuditTrail -= OnDtmAuditTrail;
            containerEvents.DTMAuditTrailEnd -= OnDtmAuditTrailEnd;
            containerEvents.DTMChannelFunctionChanged -= OnDtmChannelFunctionChanged;
            containerEvents.DTMInstanceDataListChanged -= OnDtmInstanceDataListChanged;
            containerEvents.DTMDeviceDataListChanged -= OnDtmDeviceDataListChanged;
            containerEvents.DTMDeviceTypeInfoChanged -= OnDtmDeviceTypeInfoChanged;
            containerEvents.DTMFunctionFinished -= OnDtmFunctionFinished;
            containerEvents.DTMUiFunctionStarted -= OnDtmUiFunctionStarted;
            containerEvents.DTMUiFunctionOpened -= OnDtmUiFunctionOpened;
            containerEvents.DTMUiFunctionClosed -= OnDtmUiFunctionClosed;
            containerEvents.DtmUiFunctionInitialized -= OnDtmUiFunctionInitialized;
            containerEvents.DTMProgressOperationStarted -= OnDtmProgressOperationStarted;
            containerEvents.DTMProgressOperationStopped -= OnDtmProgressOperationStopped;
            containerEvents.DTMProgressablePeriodEnter -= OnDtmProgressablePeriodEnter;
            containerEvents.DTMProgressablePeriodLeave -= OnDtmProgressablePeriodLeave;
        }

        #region DTM container events

        /// <summary>
        /// Forwards the DTMStateChanged event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="dtmState">Sate of the DTM.</param>
        /// <param name="error">Error that occurred from dtmState.transition_failed.</param>
        private void OnDtmStateChanged(object sender, string dtmId, DTMStateEnum dtmState, CommunicationError error)
        {
            // The container's sender is replaced with this proxy, so subscribers always see the
            // proxy as the source while the dtmId still names the original DTM.
            Events.OnDtmStateChanged(this, dtmId, dtmState, error);
        }

        /// <summary>
        /// Forwards the DTMProgressOperationStopped event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        private void OnDtmProgressOperationStopped(object sender, string dtmId)
        {
            // Like the other handlers, this relays one-to-one and does not filter by dtmId, so
            // events for child DTMs in the hierarchy pass through as well.
            Events.OnDTMProgressOperationStopped(this, dtmId);
        }

        /// <summary>
        /// Forwards the DTMProgressOperationStarted event from the contaner to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender object.</param>
        /// <param name="dtmId">The DTM id of the child DTM in hierarchie.</param>
        private void OnDtmProgressOperationStarted(object sender, string dtmId)
        {
            Events.OnDTMProgressOperationStarted(this, dtmId);
        }

        /// <summary>
        /// Relays the start of a progressable period from the container to this proxy's
        /// subscribers, with this proxy as the sender.
        /// </summary>
        private void OnDtmProgressablePeriodEnter(object sender, string dtmId)
        {
            Events.OnDTMProgressablePeriodEnter(this, dtmId);
        }

        /// <summary>
        /// Relays the end of a progressable period; subscribers can expect it to pair with the
        /// enter event raised by the same container.
        /// </summary>
        private void OnDtmProgressablePeriodLeave(object sender, string dtmId)
        {
            Events.OnDTMProgressablePeriodLeave(this, dtmId);
        }

        /// <summary>
        /// Forwards the DTMChanged event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        private void OnDtmChanged(object sender, string dtmId)
        {
            Events.OnDtmChanged(this, dtmId);
        }

        /// <summary>
        /// Relays a change to a DTM's function list, with this proxy as the sender.
        /// </summary>
        private void OnDtmFunctionChanged(object sender, string dtmId)
        {
            Events.OnDtmFunctionChanged(this, dtmId);
        }

        /// <summary>
        /// Forwards the DtmParamChanged event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The dtm id.</param>
        protected virtual void OnDtmParameterChanged(object sender, string dtmId)
        {
            // This handler is virtual; an override that skips the base call stops parameter-change
            // notifications from reaching this proxy's subscribers.
            Events.OnDtmParameterChanged(this, dtmId);
        }

        /// <summary>
        /// Forwards the DTMLockChanged event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="locked">if set to <c>true</c> [locked].</param>
        /// <param name="lockedByUser">The user that currently locked the DTM or null.</param>
        private void OnDtmLockChanged(object sender, string dtmId, bool locked, UserInformation lockedByUser)
        {
            // lockedByUser may be null, for example when the DTM is unlocked, and it is passed on
            // as is.
            Events.OnDtmLockChanged(this, dtmId, locked, lockedByUser);
        }

        /// <summary>
        /// Forwards the DTMDownloadFinished event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="success">Indicates whether the download succeeded or failed.</param>
        private void OnDtmDownloadFinished(object sender, string dtmId, bool success)
        {
            Events.OnDtmDownloadFinished(this, dtmId, success);
        }

        /// <summary>
        /// Forwards the DTMUploadFinished event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="success">Indicates whether the upload succeeded or failed.</param>
        private void OnDtmUploadFinished(object sender, string dtmId, bool success)
        {
            Events.OnDtmUploadFinished(this, dtmId, success);
        }

        /// <summary>
        /// Forwards the DTMProgress event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="progress">The actual progress</param>
        /// <param name="message">The message.</param>
        /// <param name="show">if true shows the progress if false hides the progress</param>
        private void OnDtmProgress(object sender, string dtmId, int progress, string message, bool show)
        {
            // The show flag is passed on unchanged, so subscribers decide whether to display or
            // hide the progress.
            Events.OnDtmProgress(this, dtmId, progress, message, show);
        }

        /// <summary>
        /// Forwards the DTMError event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="message">The error message.</param>
        private void OnDtmError(object sender, string dtmId, string message)
        {
            Events.OnDtmError(this, dtmId, message);
        }

        /// <summary>
        /// Forwards the DTMPrint event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="functionId">The function id.</param>
        private void OnDtmPrint(object sender, string dtmId, string functionId)
        {
            Events.OnDtmPrint(this, dtmId, functionId);
        }

        /// <summary>
        /// Forwards the DTMNavigation event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        private void OnDtmNavigation(object sender, string dtmId)
        {
            Events.OnDtmNavigation(this, dtmId);
        }

        /// <summary>
        /// Forwards the DTMAuditTrailStart/Event to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        private void OnDtmAuditTrailStart(object sender, string dtmId)
        {
            Events.OnDtmAuditTrailStart(this, dtmId);
        }

        /// <summary>
        /// Forwards the DTMAuditTrail event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="xmlLogEntry">The XML log entry.</param>
        private void OnDtmAuditTrail(object sender, string dtmId, string xmlLogEntry)
        {
            // The XML log entry is passed through as a raw string and is neither parsed nor
            // checked here.
            Events.OnDtmAuditTrail(this, dtmId, xmlLogEntry);
        }

        /// <summary>
        /// Forwards the DTMAuditTrailEnd event to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        private void OnDtmAuditTrailEnd(object sender, string dtmId)
        {
            Events.OnDtmAuditTrailEnd(this, dtmId);
        }

        /// <summary>
        /// Forwards DTMChannelFunctionChanged event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="channelPath">The channel path.</param>
        private void OnDtmChannelFunctionChanged(object sender, string dtmId, string channelPath)
        {
            Events.OnDtmChannelFunctionChanged(this, dtmId, channelPath);
        }

        /// <summary>
        /// Forwards the DTMInstanceDataListChanged event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        private void OnDtmInstanceDataListChanged(object sender, string dtmId)
        {
            Events.OnDtmInstanceDataListChanged(this, dtmId);
        }

        /// <summary>
        /// Forwards the DTMDeviceDataListChanged event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        private void OnDtmDeviceDataListChanged(object sender, string dtmId)
        {
            Events.OnDtmDeviceDataListChanged(this, dtmId);
        }

        /// <summary>
        /// Forwards the OnDtmDeviceTypeInfoChanged event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        private void OnDtmDeviceTypeInfoChanged(object sender, string dtmId)
        {
            Events.OnDtmDeviceTypeInfoChanged(this, dtmId);
        }

        /// <summary>
        /// Forwards the DTMFunctionFinished event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">Object that raised the event.</param>
        /// <param name="dtmId">The Id of the dtm that raised the event.</param>
        /// <param name="functionId">The Id of the function used.</param>
        /// <param name="success">indicates if the function was invoked successfully.</param>
        /// <param name="functionResult">Result of the function execution</param>
        private void OnDtmFunctionFinished(object sender, string dtmId, string functionId, bool success, FunctionResult functionResult)
        {
            Events.OnDtmFunctionFinished(this, dtmId, functionId, success, functionResult);
        }

        /// <summary>
        /// Forwards the DTMUiFunctionStarted event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The dtm id.</param>
        /// <param name="invokeId">The invoke id.</param>
        private void OnDtmUiFunctionStarted(object sender, string dtmId, string invokeId)
        {
            Events.OnDtmUiFunctionStarted(this, dtmId, invokeId);
        }

        /// <summary>
        /// Forwards the DTMUiFunctionOpened event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="invokeId">The invoke id.</param>
        private void OnDtmUiFunctionOpened(object sender, string dtmId, string invokeId)
        {
            Events.OnDtmUiFunctionOpened(this, dtmId, invokeId);
        }

        /// <summary>
        /// Forwards the DTMUiFunctionClosed event from the container to all its subscribers.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="dtmId">The DTM id.</param>
        /// <param name="invokeId">The invoke id.</param>
        private void OnDtmUiFunctionClosed(object sender, string dtmId, string invokeId)
        {
            Events.OnDtmUiFunctionClosed(this, dtmId, invokeId);
        }

        /// <summary>
        /// Called when DTM has performed all steps to initialize its UI. The container can now invoke further commands to the DTM.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="DtmUiFunctionInitializedEventArgs"/> instance containing the event data.</param>
        private void OnDtmUiFunctionInitialized(object sender, DtmUiFunctionInitializedEventArgs args)
        {
            // The event arguments object is forwarded as is rather than unpacked, so subscribers
            // receive the same instance.
            Events.OnDtmUiFunctionInitialized(this, args);
        }

        #endregion
    }
}
