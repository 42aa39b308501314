/*
 * Acts as a central publisher for notifications about DTM instances: callers invoke the On...
 * methods, and each one forwards its arguments to the subscribers of the matching event. Every
 * emit method follows the same pattern. It returns at once when no handler is attached. Otherwise
 * it invokes the event delegate inside a try block and hands any exception a handler throws to
 * LogException, so the exception never reaches the caller. A throwing handler still ends the
 * multicast call, so handlers registered after it miss that notification, and the only state
 * shared between raisers and subscribers is the set of event delegates.
 */
using Fdt.Dtm.Functions;
using System;
using RuntimeFrame.Globals;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Class holds all events of Dtm proxy.
    /// </summary>
    public class DTMProxyEvents : BaseEvents, IDtmProxyEvents
    {
        /// <inheritdoc />
        public event DisposedEventHandler Disposed;

        /// <inheritdoc />
        public event DTMStateChangedEventHandler DTMStateChanged;

        /// <inheritdoc />
        public event DTMChangedEventHandler DTMChanged;

        /// <inheritdoc />
        public event DTMProgressOperationStartedEventHandler DTMProgressOperationStarted;

        /// <inheritdoc />
        public event DTMProgressOperationStoppedEventHandler DTMProgressOperationStopped;

        /// <inheritdoc />
        public event DTMProgressablePeriodEnterEventHandler DTMProgressablePeriodEnter;

        /// <inheritdoc />
        public event DTMProgressablePeriodLeaveEventHandler DTMProgressablePeriodLeave;

        /// <inheritdoc />
        public event DTMDeviceTypeInfoChangedEventHandler DTMDeviceTypeInfoChanged;

        /// <inheritdoc />
        public event DTMFunctionChangedEventHandler DTMFunctionChanged;

        /// <inheritdoc />
        public event DTMParameterChangedEventHandler DTMParameterChanged;

        /// <inheritdoc />
        public event DTMLockChangedEventHandler DTMLockChanged;

        /// <inheritdoc />
        public event DTMDownloadFinishedEventHandler DTMDownloadFinished;

        /// <inheritdoc />
        public event DTMUploadFinishedEventHandler DTMUploadFinished;

        /// <inheritdoc />
        public event DTMProgressEventHandler DTMProgress;

        /// <inheritdoc />
        public event DTMErrorEventHandler DTMError;

        /// <inheritdoc />
        public event DTMPrintEventHandler DTMPrint;

        /// <inheritdoc />
        public event DTMNavigationEventHandler DTMNavigation;

        /// <inheritdoc />
        public event DTMAuditTrailStartEventHandler DTMAuditTrailStart;

        /// <inheritdoc />
        public event DTMAuditTrailEventHandler DTMAuditTrail;

        /// <inheritdoc />
        public event DTMAuditTrailEndEventHandler DTMAuditTrailEnd;

        /// <inheritdoc />
        public event DTMChannelFunctionChangedEventHandler DTMChannelFunctionChanged;

        /// <inheritdoc />
        public event RedundantDTMAddedEventHandler RedundantDTMAdded;

        /// <inheritdoc />
        public event RedundantDTMRemovedEventHandler RedundantDTMRemoved;

        /// <inheritdoc />
        public event DTMDataListChangedEventHandler DTMInstanceDataListChanged;

        /// <inheritdoc />
        public event DTMDataListChangedEventHandler DTMDeviceDataListChanged;
		
		/// <inheritdoc />
        public event DTMFunctionFinishedEventHandler DTMFunctionFinished;

        /// <inheritdoc />
        public event DTMUiFunctionStartedEventHandler DTMUiFunctionStarted;
        
        /// <inheritdoc />
        public event DTMUiFunctionOpenedEventHandler DTMUiFunctionOpened;

        /// <inheritdoc />
        public event DTMUiFunctionClosedEventHandler DTMUiFunctionClosed;

        /// <inheritdoc />
        public event DtmUiFunctionInitializedEventHandler DtmUiFunctionInitialized;


        #region Emit methods

        /// <inheritdoc />
        public void OnDisposed(object sender)
        {
            // An event with no subscribers holds a null delegate, so this check skips the raise
            // and avoids the NullReferenceException that invoking a null delegate would throw.
            if (Disposed == null)
            {
                return;
            }

            // The try block covers the whole multicast invocation: subscribers run in the order
            // they were added, and the first one that throws stops the remaining ones for this
            // call.
            try
            {
                Disposed(sender);
            }
            catch (Exception ex)
            {
                // The exception is passed to LogException and not rethrown, so OnDisposed returns
                // normally even when a handler fails.
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmStateChanged(object sender, string dtmId, DTMStateEnum dtmState, CommunicationError error)
        {
            // This uses the same guard as every other emit method, so nothing is raised until at
            // least one handler is attached to DTMStateChanged.
            if (DTMStateChanged == null)
            {
                return;
            }

            try
            {
                // dtmState and error are forwarded exactly as received; this method does not check
                // whether the state and the communication error agree with each other.
                DTMStateChanged(sender, dtmId, dtmState, error);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmChanged(object sender, string dtmId)
        {
            if (DTMChanged == null)
            {
                return;
            }

            try
            {
                // The notification carries only the sender and dtmId, so subscribers learn which
                // DTM changed but not what changed.
                DTMChanged(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmDeviceTypeInfoChanged(object sender, string dtmId)
        {
            if (DTMDeviceTypeInfoChanged == null)
            {
                return;
            }

            try
            {
                // This raise mirrors OnDtmChanged and differs only in which event its subscribers
                // are attached to.
                DTMDeviceTypeInfoChanged(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmFunctionChanged(object sender, string dtmId)
        {
            if (DTMFunctionChanged == null)
            {
                return;
            }

            try
            {
                DTMFunctionChanged(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDTMProgressOperationStarted(object sender, string dtmId)
        {
            // OnDTMProgressOperationStarted and OnDTMProgressOperationStopped share no state, so
            // nothing here checks that a stop follows a start for the same dtmId.
            if (DTMProgressOperationStarted == null)
            {
                return;
            }

            try
            {
                DTMProgressOperationStarted(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDTMProgressOperationStopped(object sender, string dtmId)
        {
            if (DTMProgressOperationStopped == null)
            {
                return;
            }

            try
            {
                DTMProgressOperationStopped(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDTMProgressablePeriodEnter(object sender, string dtmId)
        {
            // The period enter and leave notifications are independent raises as well; an
            // unmatched enter or leave reaches subscribers unchanged.
            if (DTMProgressablePeriodEnter == null)
            {
                return;
            }

            try
            {
                DTMProgressablePeriodEnter(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDTMProgressablePeriodLeave(object sender, string dtmId)
        {
            if (DTMProgressablePeriodLeave == null)
            {
                return;
            }

            try
            {
                DTMProgressablePeriodLeave(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmParameterChanged(object sender, string dtmId)
        {
            if (DTMParameterChanged == null)
            {
                return;
            }

            try
            {
                // Only the DTM identifier is passed on; which parameter changed is not part of
                // this event's arguments.
                DTMParameterChanged(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmLockChanged(object sender, string dtmId, bool locked, UserInformation lockedByUser)
        {
            if (DTMLockChanged == null)
            {
                return;
            }

            try
            {
                // lockedByUser is forwarded even when locked is false; no check here ties the two
                // arguments together.
                DTMLockChanged(sender, dtmId, locked, lockedByUser);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmDownloadFinished(object sender, string dtmId, bool success)
        {
            if (DTMDownloadFinished == null)
            {
                return;
            }

            try
            {
                // success is forwarded as is, so a handler tells a failed download from a
                // completed one by this flag rather than by a separate event.
                DTMDownloadFinished(sender, dtmId, success);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmUploadFinished(object sender, string dtmId, bool success)
        {
            if (DTMUploadFinished == null)
            {
                return;
            }

            try
            {
                // Uploads use their own event with the same arguments as downloads, so a
                // subscriber to DTMDownloadFinished is not told about uploads.
                DTMUploadFinished(sender, dtmId, success);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmProgress(object sender, string dtmId, int progress, string message, bool show)
        {
            if (DTMProgress == null)
            {
                return;
            }

            try
            {
                // progress, message and show pass straight through with no range check on
                // progress, so a value such as 150 or -1 reaches subscribers unchanged.
                DTMProgress(sender, dtmId, progress, message, show);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmError(object sender, string dtmId, string message)
        {
            if (DTMError == null)
            {
                return;
            }

            try
            {
                // The error text is relayed only as an event; reporting an error this way does not
                // throw or change any state in this class.
                DTMError(sender, dtmId, message);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmPrint(object sender, string dtmId, string functionId)
        {
            if (DTMPrint == null)
            {
                return;
            }

            try
            {
                // functionId is forwarded alongside dtmId without being checked or looked up.
                DTMPrint(sender, dtmId, functionId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmNavigation(object sender, string dtmId)
        {
            if (DTMNavigation == null)
            {
                return;
            }

            try
            {
                DTMNavigation(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmAuditTrailStart(object sender, string dtmId)
        {
            if (DTMAuditTrailStart == null)
            {
                return;
            }

            try
            {   
                // DTMAuditTrailStart, DTMAuditTrail and DTMAuditTrailEnd are independent events,
                // so the start, entries and end sequence exists only in the order in which callers
                // raise them.
                DTMAuditTrailStart(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmAuditTrail(object sender, string dtmId, string xmlLogEntry)
        {
            if (DTMAuditTrail == null)
            {
                return;
            }

            try
            {
                // xmlLogEntry is handed on as a plain string; it is not parsed or validated here.
                DTMAuditTrail(sender, dtmId, xmlLogEntry);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmAuditTrailEnd(object sender, string dtmId)
        {
            if (DTMAuditTrailEnd == null)
            {
                return;
            }

            try
            {
                DTMAuditTrailEnd(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmChannelFunctionChanged(object sender, string dtmId, string channelPath)
        {
            if (DTMChannelFunctionChanged == null)
            {
                return;
            }

            try
            {
                // channelPath is passed on unchanged together with dtmId.
                DTMChannelFunctionChanged(sender, dtmId, channelPath);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnRedundantDtmAdded(object sender, string dtmSystemTag, string parentSystemTag, string channelPath)
        {
            if (RedundantDTMAdded == null)
            {
                return;
            }

            try
            {
                // Redundant DTMs are identified by system tags and a channel path rather than by a
                // dtmId, and all three strings are forwarded unchanged.
                RedundantDTMAdded(sender, dtmSystemTag, parentSystemTag, channelPath);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnRedundantDtmRemoved(object sender, string dtmSystemTag, string parentSystemTag, string channelPath)
        {
            if (RedundantDTMRemoved == null)
            {
                return;
            }

            try
            {
                // This mirrors OnRedundantDtmAdded with the same three identifiers; nothing here
                // checks that a removed DTM was earlier reported as added.
                RedundantDTMRemoved(sender, dtmSystemTag, parentSystemTag, channelPath);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmInstanceDataListChanged(object sender, string dtmId)
        {
            if (DTMInstanceDataListChanged == null)
            {
                return;
            }

            try
            {
                // Handlers receive this events object as sender; the sender argument passed to
                // OnDtmInstanceDataListChanged is not forwarded.
                DTMInstanceDataListChanged(this, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmDeviceDataListChanged(object sender, string dtmId)
        {
            if (DTMDeviceDataListChanged == null)
            {
                return;
            }

            try
            {
                // As in the instance data list method, subscribers see this object as sender
                // regardless of the sender the caller supplies.
                DTMDeviceDataListChanged(this, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmFunctionFinished(object sender, string dtmId, string functionId, bool success, FunctionResult functionResult)
        {
            if (DTMFunctionFinished == null)
            {
                return;
            }
            
            try
            {
                // This passes this as sender along with functionId, success and functionResult;
                // here the caller's sender is dropped, unlike in earlier emit methods such as
                // OnDtmError.
                DTMFunctionFinished(this, dtmId, functionId, success, functionResult);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmUiFunctionStarted(object sender, string dtmId, string invokeId)
        {
            if (DTMUiFunctionStarted == null)
            {
                return;
            }

            try
            {
                // The started, opened and closed notifications each carry an invokeId parameter,
                // so subscribers can match them to one another by that value.
                DTMUiFunctionStarted(this, dtmId, invokeId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmUiFunctionOpened(object sender, string dtmId, string invokeId)
        {
            if (DTMUiFunctionOpened == null)
            {
                return;
            }
            
            try
            {
                // The sender is again replaced by this; only dtmId and invokeId come from the
                // caller.
                DTMUiFunctionOpened(this, dtmId, invokeId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmUiFunctionClosed(object sender, string dtmId, string invokeId)
        {
            if (DTMUiFunctionClosed == null)
            {
                return;
            }
            
            try
            {
                // A closed notification is raised even if no opened one was raised for the same
                // invokeId, because these methods keep no record of earlier calls.
                DTMUiFunctionClosed(this, dtmId, invokeId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }

        /// <inheritdoc />
        public void OnDtmUiFunctionInitialized(object sender, DtmUiFunctionInitializedEventArgs args)
        {
            if (DtmUiFunctionInitialized == null)
            {
                return;
            }
            
            try
            {
                // Unlike the other emit methods, the arguments arrive already packed in a
                // DtmUiFunctionInitializedEventArgs object, which is forwarded as is with this as
                // sender.
                DtmUiFunctionInitialized(this, args);
            }
            catch (Exception ex)
            {
                // As in every other emit method, a handler's exception goes to LogException and
                // does not reach the caller.
                LogException(ex);
            }
        }

        #endregion

    }
}
