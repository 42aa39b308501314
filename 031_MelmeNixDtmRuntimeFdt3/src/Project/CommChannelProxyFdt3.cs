namespace MelmeNix.DtmRuntime.Fdt3.Project
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using Fdt;
    using Fdt.Communication;
    using Fdt.Dtm;
    using MelmeNix.DtmRuntime.Fdt3.Resources;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Utilities.Fdt3;

    /// <summary>
    /// Class to manage communication channel functionality.
    /// </summary>
    internal class CommChannelProxyFdt3 : BaseAspectsFdt3, IDisposable, IFdt3CommChannelProxy, ICommChannelProxy
    {
        #region Fields...

        /// <summary>
        /// The parent DTM container object.
        /// </summary>
        private readonly IDtmContainerFdt3 mDtmContainer;

        /// <summary>
        /// The Fdt3 communication channel object.
        /// </summary>
        private readonly ICommunicationChannel mFdt3CommunicationChannel;

        /// <summary>
        /// The communication channel proxy persistence object.
        /// </summary>
        private readonly CommChannelInfo mCommChannelInfo;

        /// <summary>
        /// The communication channel proxy events.
        /// </summary>
        private readonly CommChannelProxyEvents mProxyEvents;

        /// <summary>
        /// The current running asynchronous scan process.
        /// </summary>
        private IAsyncResult mCurrentScanOperation;

        /// <summary>
        /// The internal scan busy flag - note: either scanning or cancellation is in process.
        /// </summary>
        private bool mIsScanningCancellingPending;

        /// <summary>
        /// Flag to determine if the cancellation flag has been set - this can happen when a scan request starts
        /// then encounters an error that causes the scan status registration to fail, as such
        /// the EndScanRequest cannot be called, but the operation still needs to be cancelled so
        /// all our clean up logic can be called.
        /// </summary>
        private bool mCancellationFlagSet;
        #endregion

        #region Constructor...

        /// <summary>
        /// Initializes a new instance of the <see cref="CommChannelProxyFdt3"/> class.
        /// </summary>
        /// <param name="dtmContainer">The DTM container.</param>
        /// <param name="commChannelInfo">The communication channel information.</param>
        /// <exception cref="System.ArgumentNullException">
        /// </exception>
        public CommChannelProxyFdt3(IDtmContainerFdt3 dtmContainer, CommChannelInfo commChannelInfo) : base(dtmContainer)
        {
            if (dtmContainer == null)
            {
                throw new ArgumentNullException(nameof(dtmContainer));
            }

            if (commChannelInfo == null)
            {
                throw new ArgumentNullException(nameof(commChannelInfo));
            }

            this.mProxyEvents = new CommChannelProxyEvents();
            this.mDtmContainer = dtmContainer;
            this.mCommChannelInfo = commChannelInfo;
            // The FDT channel object is fetched once by channel id and reused for the lifetime of
            // this proxy.
            this.mFdt3CommunicationChannel = this.mDtmContainer.GetCommunicationChannel(this.mCommChannelInfo.Id);
        }

        #endregion


        #region Proxy properties...

        /// <inheritdoc />
        string ICommChannelProxy.ChannelID
        {
            get
            {
                return this.mCommChannelInfo.Id;
            }
        }

        /// <inheritdoc />
        string ICommChannelProxy.ChannelLabel
        {
            get
            {
                return this.mCommChannelInfo.Label;
            }
        }

        /// <inheritdoc />
        ICommChannelProxyEvents ICommChannelProxy.Events
        {
            get
            {
                return this.mProxyEvents;
            }
        }

        /// <inheritdoc />
        ICommunicationChannel IFdt3CommChannelProxy.FDTChannel
        {
            get
            {
                return this.mFdt3CommunicationChannel;
            }
        }

        /// <inheritdoc />
        IReadOnlyCollection<BusProtocol> ICommChannelProxy.SupportedProtocols
        {
            get
            {
                // The external call is logged before the channel is queried, so the log entry
                // exists even if reading SupportedProtocols throws.
                var callDescription = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ICommunicationChannelSupportedProtocolsCall, this.mCommChannelInfo.Id);
                this.mDtmContainer.LogDtmEvent(LogEventTypeEnum.ExternalCall, callDescription);
                return Fdt3DatatypeHelper.ToBusProtocolCollection(this.mFdt3CommunicationChannel.SupportedProtocols);
            }
        }
        #endregion
        #region Proxy API Methods...

        /// <inheritdoc />
        public void Scan(ScanRequest scanRequest, DTMScanResultHandler scanFoundNotificationHandler, DTMScanResultHandler scanCompleteNotificationHandler)
        {
            if (scanRequest == null)
            {
                throw new DTMScanRequestException(this, this.mDtmContainer.DtmId, DtmRuntimeFdt3Resources.CommChannelProxy023);
            }

            if (scanCompleteNotificationHandler == null)
            {
                throw new DTMScanRequestException(this, this.mDtmContainer.DtmId, DtmRuntimeFdt3Resources.CommChannelProxy024);
            }

            // do we support scanning
            if (this.mFdt3CommunicationChannel.Scanning == null)
            {
                throw new DTMFunctionNotSupportedException(this, this.mDtmContainer.DtmId, DtmRuntimeFdt3Resources.CommChannelProxy027);
            }

            // Check for a busy state.
            if (this.mDtmContainer.IsBusy)
            {
                throw new DTMScanRequestException(this, this.mDtmContainer.DtmId, DtmRuntimeFdt3Resources.CommChannelProxy022);
            }

            try
            {
                // clear the cancelled flag
                this.mCancellationFlagSet = false;
                this.mIsScanningCancellingPending = true;

                // GoOnline runs with mIsScanningCancellingPending already true, so a CancelScan
                // arriving while the connection is made only sets mCancellationFlagSet and returns
                // true instead of throwing.
                this.mDtmContainer.GoOnline(ConnectMode.Online, DeviceTypeCheckMode.Strict, string.Empty);

                // check that the cancellation flag has not been called by the online call above.
                if (!this.mCancellationFlagSet)
                {
                    CancellationState scanCancelState = new CancellationState(scanFoundNotificationHandler, scanCompleteNotificationHandler);
                    // The CancellationState rides along as async state so ScanProgress and EndScan
                    // can reach this request's handlers without storing them on the proxy.
                    // The busy flag is raised before BeginScanRequest, because EndScan may lower it
                    // again before the call returns; a second Scan call is refused with
                    // CommChannelProxy022 while it is set.
                    this.mDtmContainer.SetDtmBusyState(true);
                    IAsyncResult scanOperation;
                    try
                    {
                        scanOperation = this.mFdt3CommunicationChannel.Scanning.BeginScanRequest(scanRequest, this.ScanProgress, this.EndScan, scanCancelState);
                    }
                    catch
                    {
                        this.mDtmContainer.SetDtmBusyState(false);
                        throw;
                    }

                    // A scan that has already completed keeps no handle.
                    if (!scanOperation.IsCompleted)
                    {
                        this.mCurrentScanOperation = scanOperation;
                    }
                }
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.CommChannelProxy013, this.mCommChannelInfo.Id);
                // Any failure from GoOnline or BeginScanRequest is rethrown wrapped with the
                // channel id, and the finally block still clears the pending flag.
                throw RuntimeFrameException.GetCausalException(this, message, ex);
            }
            finally
            {
                // Completed operations so clear the flag.
                this.mIsScanningCancellingPending = false;
            }
        }

        /// <inheritdoc />
        public void Scan(ScanRequestBasic scanRequest, DTMScanResultHandler scanFoundNotificationHandler, DTMScanResultHandler scanCompleteNotificationHandler)
        {
            // The basic request is converted to the FDT 3 form so both overloads share one
            // validation and start-up path.
            var fdt3ScanRequest = InternalFactoryFdt3.Map(scanRequest);

            this.Scan(fdt3ScanRequest, scanFoundNotificationHandler, scanCompleteNotificationHandler);
        }

        /// <inheritdoc />
        bool ICommChannelProxy.CancelScan()
        {
            // A null operation means either no scan was started or EndScan has already finished
            // one, because EndScan resets the field to null.
            if (this.mCurrentScanOperation == null)
            {
                // we may be in the middle of getting ready for a scan
                if (this.mIsScanningCancellingPending)
                {
                    this.mCancellationFlagSet = true;
                    return true;
                }

                // Cancelling when nothing is running or being prepared is treated as a caller
                // error, not a silent no-op.
                throw new InvalidOperationException(DtmRuntimeFdt3Resources.InvalidOperationExceptionScanningIsNotActive);
            }

            try
            {
                // Cancellation is only requested here; completion is still reported through
                // EndScan, which delivers the final result and clears the busy state.
                this.mFdt3CommunicationChannel.Scanning.CancelScanRequest(this.mCurrentScanOperation);

                return true;
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.CommChannelProxy021, this.mCommChannelInfo.Id);
                throw RuntimeFrameException.GetCausalException(this, message, ex);
            }
        }
        #endregion

        #region Disposal handler...

        /// <inheritdoc />
        void IDisposable.Dispose()
        {
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns>CommChannelProxyFdt3.</returns>
        internal CommChannelProxyFdt3 Clone()
        {
            // The clone gets its own events object and scan state, but it shares the container and
            // channel info and looks up the channel again by the same id.
            return new CommChannelProxyFdt3(this.mDtmContainer, this.mCommChannelInfo);
        }
        #endregion

        #region FDT event handlers...

        /// <summary>
        /// Defines a method that will be invoked when intermediate scan results have been made available.
        /// </summary>
        /// <param name="progressInfo">The scan progress information.</param>
        /// <param name="state">The asynchronous scanning state.</param>
        private void ScanProgress(ProgressInfo<FdtList<DeviceScanInfo>> progressInfo, object state)
        {
            CancellationState scanCancelState = state as CancellationState;

            if (scanCancelState == null)
            {
                // Only state created by Scan is accepted; any other state means the callback does
                // not belong to this proxy's request.
                throw new ArgumentException(DtmRuntimeFdt3Resources.DTMContainerFdt3ExceptionInvalidCancellationParameter, nameof(state));
            }

            // The trailing true keeps the progress display open; EndScan closes it with false.
            this.mDtmContainer.RaiseDtmProgressEvent(progressInfo.PercentComplete, progressInfo.Message, true);

            // The found handler is optional, so intermediate results are dropped when the caller
            // passed null.
            if (scanCancelState.ScanFoundNotificationHandler != null)
            {
                ScanResultFdt3 scanResult = new ScanResultFdt3(progressInfo.IntermediateResult, ScanResultStates.Intermediate);
                scanCancelState.ScanFoundNotificationHandler(this, this.mDtmContainer.DtmId, scanResult);
            }
        }

        /// <summary>
        /// Defines a method that will be invoked when all scan results for a scan request have been made available.
        /// </summary>
        /// <param name="cancellationParameter">The asynchronous cancellation parameter.</param>
        private void EndScan(IAsyncResult cancellationParameter)
        {
            CancellationState scanCancelState = cancellationParameter.AsyncState as CancellationState;

            if (scanCancelState == null)
            {
                throw new ArgumentException(DtmRuntimeFdt3Resources.DTMContainerFdt3ExceptionInvalidCancellationParameter, nameof(cancellationParameter));
            }

            // Finished raising progress.
            this.mDtmContainer.RaiseDtmProgressEvent(100, string.Empty, false);

            // Make a scan result for the call-back
            ScanResultFdt3 scanResult = null;

            try
            {
                // EndScanRequest can throw for a failed or cancelled scan, so that exception is
                // turned into a result object and the host is always told the scan ended.
                scanResult = new ScanResultFdt3(this.mFdt3CommunicationChannel.Scanning.EndScanRequest(cancellationParameter), ScanResultStates.Completed);
            }
            catch (Exception ex)
            {
                scanResult = new ScanResultFdt3(ex);
            }
            finally
            {
                // Send-off the callback to the host...
                scanCancelState.ScanCompleteNotificationHandler(this, this.mDtmContainer.DtmId, scanResult);

                // Clearing the operation makes a later CancelScan throw "scanning is not active"
                // instead of cancelling a finished request.
                this.mCurrentScanOperation = null;

                // Flag the Dtm container to say that the it may now continue.
                this.mDtmContainer.SetDtmBusyState(false);
            }
        }
        #endregion

        #region Private definitions...

        /// <summary>
        /// Internal class to hold the async scanning state information.
        /// </summary>
        private sealed class CancellationState
        {
            /// <summary>
            /// Initializes a new instance of the <see cref="CancellationState" /> class.
            /// </summary>
            /// <param name="scanFoundNotificationHandler">The scan found notification handler.</param>
            /// <param name="scanCompleteNotificationHandler">The scan complete notification handler.</param>
            public CancellationState(DTMScanResultHandler scanFoundNotificationHandler, DTMScanResultHandler scanCompleteNotificationHandler)
            {
                this.ScanFoundNotificationHandler = scanFoundNotificationHandler;
                this.ScanCompleteNotificationHandler = scanCompleteNotificationHandler;
            }

            /// <summary>
            /// Gets the scan found notification handler.
            /// </summary>
            public DTMScanResultHandler ScanFoundNotificationHandler { get; }

            /// <summary>
            /// Gets the scan complete notification handler.
            /// </summary>
            public DTMScanResultHandler ScanCompleteNotificationHandler { get; }
        }
        #endregion
    }
}
