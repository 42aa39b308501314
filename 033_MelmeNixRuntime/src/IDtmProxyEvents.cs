using MelmeNix.Runtime.Exceptions;
using Fdt.Frame.ImportExport;
using Fdt;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// The DTMProxyEvents interface is as the events of a DTM. The events have to be defined in the change of 
    /// flow of a FDT2DTM.
    /// </summary>
    public interface IDtmProxyEvents
    {
        /// <summary>
        /// Occurs when a DTM is disposed.
        /// </summary>
        event DisposedEventHandler Disposed;

        /// <summary>
        /// Occurs when the <see cref="IDTMProxy.DTMState"/> of a DTM is changed. It is triggered on processable states only (not on DTMStateDead)
        /// A processable state is always the state after the 10 percent progress for the state arrival.
        /// E.g. for the states DTMStateOfflineDownloading data will get valid at Percent == 10. At 100 percent point for loosing the state
        /// DTMStateDownloadParameters which is also the same as entering the requested state DTMStateOffline is already over. The data is
        /// than valid.
        /// The percentage value symbolizes the remaining percentage the state must be available (not how fast the requested operation
        /// is progressing in detail).
        /// 
        /// This event does not take place when the DTMState of a DTM reaches DTMStateDead!
        /// </summary>
        event DTMStateChangedEventHandler DTMStateChanged;

        /// <summary>
        /// Occurs when data (other than the device info or parameters) of a DTM has changed.
        /// </summary>
        event DTMChangedEventHandler DTMChanged;

        /// <summary>
        /// Occurs when a <em>progress operation</em> is started. This means another operation
        /// progress is already running and new operation progress is started (so percentage
        /// starts from 0 again within new operation progress). This may repeat multiple times
        /// until first operation is finished.
        /// </summary>
        event DTMProgressOperationStartedEventHandler DTMProgressOperationStarted;

        /// <summary>
        /// Occurs when a <em>progress operation</em> is stopped. 
        /// This event it is fired when the period of the <em>progress operation</em> is complete and will occur
        /// after 100% progress event.
        /// </summary>
        event DTMProgressOperationStoppedEventHandler DTMProgressOperationStopped;

        /// <summary>
        /// Occurs when a <em>progressable period</em> is entered.
        /// </summary>
        event DTMProgressablePeriodEnterEventHandler DTMProgressablePeriodEnter;

        /// <summary>
        /// Occurs when a <em>progressable period</em> is left.
        /// </summary>
        event DTMProgressablePeriodLeaveEventHandler DTMProgressablePeriodLeave;

        /// <summary>
        /// Occurs when the <see cref="IDTMProxyBase.DTMDeviceTypeInfo"/> of the DTM data was changed.
        /// </summary>
        event DTMDeviceTypeInfoChangedEventHandler DTMDeviceTypeInfoChanged;

        /// <summary>
        /// Occurs when a DTM function changed.  
        /// </summary>
        event DTMFunctionChangedEventHandler DTMFunctionChanged;

        /// <summary>
        /// Occurs when a parameter of a DTM changed.  
        /// </summary>
        event DTMParameterChangedEventHandler DTMParameterChanged;

        /// <summary>
        /// Occurs when a process catcher is added/removed.
        /// </summary>
        event DTMLockChangedEventHandler DTMLockChanged;

        /// <summary>
        /// Occurs when the a parameter download has finished. 
        /// </summary>
        event DTMDownloadFinishedEventHandler DTMDownloadFinished;

        /// <summary>
        /// Occurs when the a parameter upload has finished. 
        /// </summary>
        event DTMUploadFinishedEventHandler DTMUploadFinished;

        /// <summary>
        /// Occurs when an operation has progressed.  
        /// </summary>
        event DTMProgressEventHandler DTMProgress;

        /// <summary>
        /// Occurs when the DTM raises an error.
        /// Severe errors are implicitly raised as exceptions when crossing the 
        /// Frame application programming interface. They need not be raised
        /// as errors BEFORE raising the exception. Nevertheless this can help on
        /// complex systems to add additional information to the exceptions for
        /// debugging purposes.  
        /// </summary>
        event DTMErrorEventHandler DTMError;

        /// <summary>
        /// Occurs when the DTM should print a given string (e.g. a report).
        /// </summary>
        event DTMPrintEventHandler DTMPrint;

        /// <summary>
        /// Occurs when the user navigates, e.g. the device tree displayed by the DTM
        /// in its GUI should show a new node.
        /// </summary>
        event DTMNavigationEventHandler DTMNavigation;

        /// <summary>
        /// Occurs when an audit trail entry should be logged. 
        /// This event starts the audit trail strings
        /// </summary>
        event DTMAuditTrailStartEventHandler DTMAuditTrailStart;

        /// <summary>
        /// Occurs when an audit trail entry should be logged. 
        /// Each single key/value pair will trigger this event.
        /// </summary>
        event DTMAuditTrailEventHandler DTMAuditTrail;

        /// <summary>
        /// Occurs when an audit trail entry should be logged. 
        /// This event ends the audit trail string
        /// </summary>
        event DTMAuditTrailEndEventHandler DTMAuditTrailEnd;

        /// <summary>
        /// Occurs when the physical communication channel function within a device has changed.
        /// </summary>
        event DTMChannelFunctionChangedEventHandler DTMChannelFunctionChanged;

        /// <summary>
        /// Occurs when a redundant DTM is added.
        /// </summary>
        event RedundantDTMAddedEventHandler RedundantDTMAdded;

        /// <summary>
        /// Occurs when a redundant DTM is removed.
        /// </summary>
        event RedundantDTMRemovedEventHandler RedundantDTMRemoved;

        /// <summary>
        /// Occurs when the DTMDataList of the instance has changed.
        /// </summary>
        event DTMDataListChangedEventHandler DTMInstanceDataListChanged;

        /// <summary>
        /// Occurs when the DTMDataList of the instance has changed.
        /// </summary>
        /// <remarks>
        /// Triggered by Dtms that don't support an own ui.
        /// </remarks>
        event DTMDataListChangedEventHandler DTMDeviceDataListChanged;

        /// <summary>
        /// Occurs when the DTM closes the DTM handshake.
        /// </summary>
        event DTMFunctionFinishedEventHandler DTMFunctionFinished;

        // general DTM UI function event handlers

        /// <summary>
        /// Occurs when a DTM UI function iss starting.
        /// </summary>
        event DTMUiFunctionStartedEventHandler DTMUiFunctionStarted;

        /// <summary>
        /// Occurs when a non-modal DTM UI function is opened.
        /// </summary>
        event DTMUiFunctionOpenedEventHandler DTMUiFunctionOpened;

        /// <summary>
        /// Occurs when a non-modal DTM UI function is closed.
        /// </summary>
        event DTMUiFunctionClosedEventHandler DTMUiFunctionClosed;

        /// <summary>
        /// Occurs when a DTM UI function is initialized.
        /// </summary>
        event DtmUiFunctionInitializedEventHandler DtmUiFunctionInitialized;
    }
}
