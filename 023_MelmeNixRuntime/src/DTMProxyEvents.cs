/*
 * Relays notifications from device type manager objects to outside subscribers through public
 * events, one per kind of notification, most marked in their comments as coming from IDtm. Each
 * internal On... method is the only way to raise its event from outside the class. It copies the
 * delegate to a local, returns at once when nobody subscribed, invokes the subscribers, and hands
 * any exception they throw to OnDtmException from BaseEvents. The raisers share no state and do
 * not depend on each other, so they may be called in any order and any number of times. The
 * raisers from OnDtmInstanceDataListChanged onward pass this object as sender instead of their own
 * sender argument.
 */
using System;
using Fdt.Dtm;
using Fdt.Dtm.Functions;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// OnDtmException comes from BaseEvents. Every raiser in this class sends subscriber exceptions
    /// there, so a failing subscriber never throws back into the code that raised the notification.
    /// </summary>
    public class DTMProxyEvents : BaseEvents
    {
        // Dispose von IDtm
        public event DisposedEventHandler Disposed;
        /// <summary>
        /// Internal, so only code in the same assembly can raise Disposed; all the raisers below
        /// follow this same copy, check, invoke, catch shape.
        /// </summary>
        internal void OnDisposed(object sender)
        {
            // Delegates are immutable, so the local copy cannot become null between the check and
            // the call even if the last subscriber detaches on another thread meanwhile.
            DisposedEventHandler handler = Disposed;
            // With no subscribers the event field is null; returning here makes raising an event
            // nobody listens to a silent no-op rather than a NullReferenceException.
            if (handler == null)
            {
                return;
            }
            try
            {
                // A multicast delegate calls its subscribers in order and stops at the first one
                // that throws, so later subscribers miss this notification when an earlier one
                // fails.
                handler(sender);
            }
            catch (Exception ex)
            {
                // The exception does not propagate further; OnDisposed returns normally after
                // handing it on, and the caller cannot tell that a subscriber failed.
                OnDtmException(ex);
            }
        }

        // DTMStateChanged von IDtm
        public event DTMStateChangedEventHandler DTMStateChanged;
        /// <summary>
        /// Forwards the document, the new state and the CommunicationError object unchanged; no
        /// state value is checked or stored here, so repeated or unchanged states reach subscribers
        /// every time.
        /// </summary>
        internal void OnDTMStateChanged(object sender, string dtmDocument, DTMStateEnum dtmState, CommunicationError error)
        {
            DTMStateChangedEventHandler handler = DTMStateChanged;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument, dtmState, error);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }

        // DTMChanged von IDtm
        public event DTMChangedEventHandler DTMChanged;
        /// <summary>
        /// Same two-argument shape as most raisers below: the sender and the document string go to
        /// subscribers exactly as received, null included.
        /// </summary>
        internal void OnDTMChanged(object sender, string dtmDocument)
        {
            DTMChangedEventHandler handler = DTMChanged;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMDeviceTypeInfoChanged von IDtm
        public event DTMDeviceTypeInfoChangedEventHandler DTMDeviceTypeInfoChanged;
        /// <summary>
        /// Raises DTMDeviceTypeInfoChanged with the sender and document passed through unmodified.
        /// </summary>
        internal void OnDtmDeviceTypeInfoChanged(object sender, string dtmDocument)
        {
            DTMDeviceTypeInfoChangedEventHandler handler = DTMDeviceTypeInfoChanged;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }





        // DTMFunctionChanged von IDtm
        public event DTMFunctionChangedEventHandler DTMFunctionChanged;
        /// <summary>
        /// Raises DTMFunctionChanged; nothing here records which functions changed, so subscribers
        /// must query the sender themselves.
        /// </summary>
        internal void OnDtmFunctionChanged(object sender, string dtmDocument)
        {
            DTMFunctionChangedEventHandler handler = DTMFunctionChanged;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }





        // DTMProgressOperationStarted von IDtm
        public event DTMProgressOperationStartedEventHandler DTMProgressOperationStarted;
        /// <summary>
        /// Started and stopped are raised by separate methods with no shared flag, so nothing here
        /// ensures that a stop follows a start or that starts are not nested.
        /// </summary>
        internal void OnDTMProgressOperationStarted(object sender, string dtmDocument)
        {
            DTMProgressOperationStartedEventHandler handler = DTMProgressOperationStarted;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMProgressOperationStopped von IDtm
        public event DTMProgressOperationStoppedEventHandler DTMProgressOperationStopped;
        /// <summary>
        /// May be raised without a preceding OnDTMProgressOperationStarted; subscribers see
        /// whatever sequence the caller produces.
        /// </summary>
        internal void OnDTMProgressOperationStopped(object sender, string dtmDocument)
        {
            DTMProgressOperationStoppedEventHandler handler = DTMProgressOperationStopped;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMProgressablePeriodEnter von IDtm
        public event DTMProgressablePeriodEnterEventHandler DTMProgressablePeriodEnter;
        /// <summary>
        /// Enter and leave are independent too; the class keeps no count of open periods.
        /// </summary>
        internal void OnDTMProgressablePeriodEnter(object sender, string dtmDocument)
        {
            DTMProgressablePeriodEnterEventHandler handler = DTMProgressablePeriodEnter;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }
        // DTMProgressablePeriodLeave von IDtm
        public event DTMProgressablePeriodLeaveEventHandler DTMProgressablePeriodLeave;
        /// <summary>
        /// Raising leave without a prior enter still notifies subscribers.
        /// </summary>
        internal void OnDTMProgressablePeriodLeave(object sender, string dtmDocument)
        {
            DTMProgressablePeriodLeaveEventHandler handler = DTMProgressablePeriodLeave;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }

        // DTMParameterChanged von IDtm
        public event DTMParameterChangedEventHandler DTMParameterChanged;
        /// <summary>
        /// Raises DTMParameterChanged with the sender and document as received.
        /// </summary>
        internal void OnDTMParameterChanged(object sender, string dtmDocument)
        {
            DTMParameterChangedEventHandler handler = DTMParameterChanged;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMLockChanged von IDtm
        public event DTMLockChangedEventHandler DTMLockChanged;
        /// <summary>
        /// The locked flag and the owner are forwarded as given; no check ties them together, so
        /// for example locked false with a non-null owner reaches subscribers unchanged.
        /// </summary>
        internal void OnDTMLockChanged(object sender, string dtmDocument, bool locked, UserInformation owner)
        {
            DTMLockChangedEventHandler handler = DTMLockChanged;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument, locked, owner);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMDownloadFinished von IDtm
        public event DTMDownloadFinishedEventHandler DTMDownloadFinished;
        /// <summary>
        /// The success flag is passed straight through; a failed download is reported through this
        /// same event with success false, not through DTMError.
        /// </summary>
        internal void OnDTMDownloadFinished(object sender, string dtmDocument, bool success)
        {
            DTMDownloadFinishedEventHandler handler = DTMDownloadFinished;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument, success);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMUploadFinished von IDtm
        public event DTMUploadFinishedEventHandler DTMUploadFinished;
        /// <summary>
        /// Mirrors OnDTMDownloadFinished for uploads, with the same pass-through of success.
        /// </summary>
        internal void OnDTMUploadFinished(object sender, string dtmDocument, bool success)
        {
            DTMUploadFinishedEventHandler handler = DTMUploadFinished;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument, success);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMProgress von IDtm
        public event DTMProgressEventHandler DTMProgress;
        /// <summary>
        /// The percent value is not clamped or validated; a caller passing 150 or -5 delivers
        /// exactly 150 or -5 to subscribers, together with shortInfo and the stepback flag.
        /// </summary>
        internal void OnDTMProgress(object sender, string dtmDocument, int percent, string shortInfo, bool stepback)
        {
            DTMProgressEventHandler handler = DTMProgress;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument, percent, shortInfo, stepback);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMError von IDtm
        public event DTMErrorEventHandler DTMError;
        /// <summary>
        /// An exception thrown by a DTMError subscriber also goes to OnDtmException, so error
        /// reporting cannot itself throw back into the caller.
        /// </summary>
        internal void OnDTMError(object sender, string dtmDocument, string message)
        {
            DTMErrorEventHandler handler = DTMError;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument, message);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMPrint von IDtm
        public event DTMPrintEventHandler DTMPrint;
        /// <summary>
        /// The first string may hold a document or a function name; it is forwarded as one string,
        /// and subscribers must tell the two apart.
        /// </summary>
        internal void OnDTMPrint(object sender, string dtmDocumentOrFunctionName, string page)
        {
            DTMPrintEventHandler handler = DTMPrint;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocumentOrFunctionName, page);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMNavigation von IDtm
        public event DTMNavigationEventHandler DTMNavigation;
        internal void OnDTMNavigation(object sender, string dtmDocument)
        {
            DTMNavigationEventHandler handler = DTMNavigation;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        // DTMAuditTrailStart von IDtm
        public event DTMAuditTrailStartEventHandler DTMAuditTrailStart;
        /// <summary>
        /// Start, page and end of an audit trail are three independent raisers; nothing here
        /// enforces that they arrive in that order.
        /// </summary>
        internal void OnDTMAuditTrailStart(object sender, string dtmDocumentOrFunctionName)
        {
            DTMAuditTrailStartEventHandler handler = DTMAuditTrailStart;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocumentOrFunctionName);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }
        // DTMAuditTrail von IDtm
        public event DTMAuditTrailEventHandler DTMAuditTrail;
        /// <summary>
        /// Each call forwards one page string; pages are not buffered or joined between start and
        /// end.
        /// </summary>
        internal void OnDTMAuditTrail(object sender, string dtmDocumentOrFunctionName, string page)
        {
            DTMAuditTrailEventHandler handler = DTMAuditTrail;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocumentOrFunctionName, page);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }
        // DTMAuditTrailEnd von IDtm
        public event DTMAuditTrailEndEventHandler DTMAuditTrailEnd;
        /// <summary>
        /// Raises DTMAuditTrailEnd even if no matching start was raised before.
        /// </summary>
        internal void OnDTMAuditTrailEnd(object sender, string dtmDocumentOrFunctionName)
        {
            DTMAuditTrailEndEventHandler handler = DTMAuditTrailEnd;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocumentOrFunctionName);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }


        /// <summary>
        /// Has no IDtm note like its neighbours; its raiser follows the same pattern with three
        /// arguments.
        /// </summary>
        public event DTMChannelFunctionChangedEventHandler DTMChannelFunctionChanged;
        /// <summary>
        /// channelIdentifiers is forwarded as one string and is not split or parsed here.
        /// </summary>
        internal void OnDTMChannelFunctionChanged(object sender, string dtmDocument, string channelIdentifiers)
        {
            DTMChannelFunctionChangedEventHandler handler = DTMChannelFunctionChanged;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmDocument, channelIdentifiers);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }




        /// <summary>
        /// Carries the redundant document plus both device tags, primary first and redundant
        /// second, matching the parameter order of the raiser.
        /// </summary>
        public event RedundantDTMAddedEventHandler RedundantDTMAdded;
        /// <summary>
        /// The two tags are passed as received and are not compared, so equal or empty tags still
        /// reach subscribers.
        /// </summary>
        internal void OnRedundantDTMAdded(object sender, string dtmRedundantDocument, string primaryDeviceTag, string redundantDeviceTag)
        {
            RedundantDTMAddedEventHandler handler = RedundantDTMAdded;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmRedundantDocument, primaryDeviceTag, redundantDeviceTag);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }





        /// <summary>
        /// Counterpart of RedundantDTMAdded with the same four-argument shape.
        /// </summary>
        public event RedundantDTMRemovedEventHandler RedundantDTMRemoved;
        /// <summary>
        /// As with OnRedundantDTMAdded, nothing checks that the pair was added before it is
        /// removed.
        /// </summary>
        internal void OnRedundantDTMRemoved(object sender, string dtmRedundantDocument, string primaryDeviceTag, string redundantDeviceTag)
        {
            RedundantDTMRemovedEventHandler handler = RedundantDTMRemoved;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(sender, dtmRedundantDocument, primaryDeviceTag, redundantDeviceTag);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }





        // DTMDataListChanged von IDtm: DTMInstanceDataListChanged
        public event DTMDataListChangedEventHandler DTMInstanceDataListChanged;
        /// <summary>
        /// DTMInstanceDataListChanged and DTMDeviceDataListChanged share one delegate type; keeping
        /// two events lets subscribers tell apart which list changed.
        /// </summary>
        internal void OnDtmInstanceDataListChanged(object sender, string dtmDocument)
        {
            DTMDataListChangedEventHandler handler = DTMInstanceDataListChanged;
            if (handler == null)
            {
                return;
            }
            try
            {
                // Subscribers receive this events object as sender, not the sender argument given
                // to this method.
                handler(this, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }
        // DTMDataListChanged von IDtmWithDataList: DTMDeviceDataListChanged
        public event DTMDataListChangedEventHandler DTMDeviceDataListChanged;
        /// <summary>
        /// Raises DTMDeviceDataListChanged; its comment marks IDtmWithDataList, not IDtm, as the
        /// source.
        /// </summary>
        internal void OnDtmDeviceDataListChanged(object sender, string dtmDocument)
        {
            DTMDataListChangedEventHandler handler = DTMDeviceDataListChanged;
            if (handler == null)
            {
                return;
            }
            try
            {
                // As in OnDtmInstanceDataListChanged, this object is the sender handlers see.
                handler(this, dtmDocument);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }







        public event DTMFunctionFinishedEventHandler DTMFunctionFinished;
        /// <summary>
        /// success and result travel separately and are forwarded as given; nothing here checks
        /// that they agree.
        /// </summary>
        internal void OnDTMFunctionFinished(object sender, string dtmDocument, string functionName, bool success, FunctionResult result)
        {
            DTMFunctionFinishedEventHandler handler = DTMFunctionFinished;
            if (handler == null)
            {
                return;
            }
            try
            {
                // Handlers get this object as sender plus the document, function name, success
                // flag and FunctionResult.
                handler(this, dtmDocument, functionName, success, result);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }





        public event DTMUiFunctionStartedEventHandler DTMUiFunctionStarted;
        /// <summary>
        /// Started, opened and closed for UI functions are three independent raisers with the same
        /// three-argument shape, each passing this object as sender.
        /// </summary>
        internal void OnDTMUiFunctionStarted(object sender, string dtmDocument, string functionName)
        {
            DTMUiFunctionStartedEventHandler handler = DTMUiFunctionStarted;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(this, dtmDocument, functionName);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }





        public event DTMUiFunctionOpenedEventHandler DTMUiFunctionOpened;
        /// <summary>
        /// Raises DTMUiFunctionOpened with the document and function name unmodified.
        /// </summary>
        internal void OnDTMUiFunctionOpened(object sender, string dtmDocument, string functionName)
        {
            DTMUiFunctionOpenedEventHandler handler = DTMUiFunctionOpened;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(this, dtmDocument, functionName);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }






        public event DTMUiFunctionClosedEventHandler DTMUiFunctionClosed;
        /// <summary>
        /// Nothing here requires an earlier started or opened notification for the same function
        /// name.
        /// </summary>
        internal void OnDTMUiFunctionClosed(object sender, string dtmDocument, string functionName)
        {
            DTMUiFunctionClosedEventHandler handler = DTMUiFunctionClosed;
            if (handler == null)
            {
                return;
            }
            try
            {
                handler(this, dtmDocument, functionName);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }
        public event DtmUiFunctionInitializedEventHandler DtmUiFunctionInitialized;
        /// <summary>
        /// Unlike the raisers above, this one takes a single DtmUiFunctionInitializedEventArgs
        /// instead of separate values.
        /// </summary>
        internal void OnDtmUiFunctionInitialized(object sender, DtmUiFunctionInitializedEventArgs eventArgs)
        {
            DtmUiFunctionInitializedEventHandler handler = DtmUiFunctionInitialized;
            if (handler == null)
            {
                return;
            }
            try
            {
                // The event arguments are forwarded as received, with this object as sender.
                handler(this, eventArgs);
            }
            catch (Exception ex)
            {
                OnDtmException(ex);
            }
        }
    }
}
