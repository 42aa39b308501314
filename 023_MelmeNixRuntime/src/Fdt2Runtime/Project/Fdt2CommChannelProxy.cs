/*
 * Wraps one communication channel of a DTM held by a container: it exposes the channel's id,
 * label, event holder and supported protocols, and runs device scans through the channel's
 * asynchronous scanning interface. Scan checks its arguments and refuses a busy container. It then
 * brings the DTM online in scan mode, marks the container busy and starts the asynchronous scan.
 * Progress and completion arrive at the two private handlers, which find the caller's callbacks in
 * a ScanAsyncState and pass results on to them. The completion handler clears the stored async
 * result and releases the busy state. _scanPending and _cancelPending let a CancelScan that
 * arrives while Scan is still going online stop the scan before it is started.
 */
using System;
using System.Globalization;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.ExtensionMethods;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt2Runtime.Project
{
    /// <summary>
    /// Implementation of a communication channel proxy that interacts with the
    /// instance of the communication channel of a FDT 2.0.x DTM.
    /// </summary>
    internal class Fdt2CommChannelProxy : BaseAspects, IFDT2CommChannelProxy
    {
        /// <summary>
        /// Owning container; it supplies the channel lookup, logging, the busy state, the online
        /// transition and the DTM progress events used below.
        /// </summary>
        private readonly Fdt2DtmContainer _dtmContainer;
        /// <summary>
        /// Looked up once in the constructor by channel id, and every later call goes to this
        /// instance; its Scanning member being null means scanning is not supported.
        /// </summary>
        private readonly ICommunicationChannel _communicationChannel;
        private readonly CommChannelInfo _channelInfo;
        private readonly CommChannelProxyEvents _events;

        /// <summary>
        /// Set only when BeginScanRequest returned a result that was not yet completed, and cleared
        /// by HandleScanAsyncCallback; CancelScan treats null as no running asynchronous scan.
        /// </summary>
        private IAsyncResult _scanAsyncResult;

        /// <summary>
        /// True only while Scan is inside its try block, from before GoOnline until the finally
        /// clause.
        /// </summary>
        private bool _scanPending;
        /// <summary>
        /// Set by CancelScan during the pending window and checked after GoOnline returns, so a
        /// late cancel still stops the scan from being started.
        /// </summary>
        private bool _cancelPending;

        public Fdt2CommChannelProxy(Fdt2DtmContainer dtmContainer, CommChannelInfo channelInfo)
            : base(dtmContainer)
        {
            if (dtmContainer == null)
            {
                throw new ArgumentNullException(nameof(dtmContainer));
            }
            if (channelInfo == null)
            {
                throw new ArgumentNullException(nameof(channelInfo));
            }

            _events = new CommChannelProxyEvents();

            _dtmContainer = dtmContainer;
            _channelInfo = channelInfo;
            // Clone repeats this lookup, so each proxy resolves its channel from the container
            // when it is built.
            _communicationChannel = _dtmContainer.GetCommunicationChannel(_channelInfo.Id);
        }

        #region Implementation of interface ICommChannelProxy

        string ICommChannelProxy.ChannelID
        {
            get { return _channelInfo.Id; }
        }

        string ICommChannelProxy.ChannelLabel
        {
            get { return _channelInfo.Label; }
        }

        CommChannelProxyEvents ICommChannelProxy.Events
        {
            get { return _events; }
        }

        ICommunicationChannel IFDT2CommChannelProxy.FDTChannel
        {
            get { return _communicationChannel; }
        }

        BusCategory[] ICommChannelProxy.SupportedProtocols
        {
            get
            {
                // Every read of this property is logged as an info event with the channel id.
                var infoMessage = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.ICommunicationChannelSupportedProtocolsCall, _channelInfo.Id);
                _dtmContainer.LogDtmEvent(LogEventTypeEnum.fdtInfo, infoMessage);

                // The channel's protocol list is converted to an array for the caller.
                return _communicationChannel.SupportedProtocols.ToArray();
            }
        }

        /// <summary>
        /// progressCallback may be null and is only used if set, but finishedCallback is required;
        /// the checks above the try throw directly, while any failure inside the try is wrapped in
        /// a causal exception naming the channel.
        /// </summary>
        void ICommChannelProxy.Scan(ScanRequest scanRequest, DTMScanResultHandler progressCallback, DTMScanResultHandler finishedCallback)
        {
            if (scanRequest == null)
            {
                throw new DTMScanRequestException(this, _dtmContainer.DtmId, FrameProjectResources.CommChannelProxy023);
            }

            if (finishedCallback == null)
            {
                throw new DTMScanRequestException(this, _dtmContainer.DtmId, FrameProjectResources.CommChannelProxy024);
            }

            // A channel without a scanning interface cannot scan, so this is reported as an
            // unsupported function rather than as a bad request.
            if (_communicationChannel.Scanning == null)
            {
                throw new DTMFunctionNotSupportedException(this, _dtmContainer.DtmId, FrameProjectResources.CommChannelProxy027);
            }

            // A busy DTM is refused. SetDtmBusyState(true) before the begin marks this scan as the
            // one occupying it.
            if (_dtmContainer.IsBusy)
            {
                throw new DTMScanRequestException(this, _dtmContainer.DtmId, FrameProjectResources.CommChannelProxy022);
            }

            try
            {
                _cancelPending = false;
                _scanPending = true;

                //Go online with the device / DTM
                _dtmContainer.GoOnline(ConnectMode.ScanDevice, string.Empty);

                // If CancelScan ran while GoOnline was in progress, Scan returns without starting
                // the scan and without calling finishedCallback.
                if (_cancelPending == false)
                {

                    var scanAsyncState = new ScanAsyncState(progressCallback, finishedCallback);
                    // Busy is set before the begin call, because the completion callback may run
                    // before it returns and clears busy and scan state itself.
                    _dtmContainer.SetDtmBusyState(true);
                    IAsyncResult asyncResult;
                    try
                    {
                        // The two private handlers receive progress and completion; the
                        // ScanAsyncState is what lets them reach this call's callbacks.
                        asyncResult = _communicationChannel.Scanning.BeginScanRequest(scanRequest, HandleScanProgressCallback, HandleScanAsyncCallback, scanAsyncState);
                    }
                    catch
                    {
                        // A failed start is never completed, so the busy state is reset here;
                        // otherwise the DTM would stay marked busy and every later Scan would be
                        // refused.
                        _dtmContainer.SetDtmBusyState(false);
                        throw;
                    }

                    // If the scan already completed synchronously, its completion handler has
                    // cleared the state, and storing the handle would make CancelScan act on a
                    // finished scan.
                    if (!asyncResult.IsCompleted)
                    {
                        _scanAsyncResult = asyncResult;
                    }
                }
            }
            catch (Exception exception)
            {
                var message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy013, _channelInfo.Id);
                throw RuntimeFrameException.GetCausalException(this, message, exception);
            }
            finally
            {
                // Runs on success, on failure and after a cancelled start alike, closing the
                // window in which CancelScan only sets a flag.
                _scanPending = false;
            }
        }

        /// <summary>
        /// With no stored async result, it either flags a pending cancel and returns true or throws
        /// when no scan is starting; with a stored result, it forwards the cancel to the channel.
        /// </summary>
        bool ICommChannelProxy.CancelScan()
        {
            if (_scanAsyncResult == null)
            {
                if (_scanPending)
                {
                    _cancelPending = true;
                    return true;
                }

                // This also covers the time after a scan has finished or completed synchronously,
                // because the stored result is null then.
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionScanningIsNotActive);
            }

            try
            {
                // The outcome of a cancelled scan still reaches the caller through
                // HandleScanAsyncCallback and finishedCallback.
                _communicationChannel.Scanning.CancelScanRequest(_scanAsyncResult);
                return true;
            }
            catch (Exception exception)
            {
                var message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.CommChannelProxy021, _channelInfo.Id);
                throw RuntimeFrameException.GetCausalException(this, message, exception);
            }
        }

        void IDisposable.Dispose()
        {
            // there are currently no resources to release
        }

        #endregion

        /// <summary>
        /// The copy shares the container and channel info, but gets its own events object and fresh
        /// scan state, and it looks the channel up again.
        /// </summary>
        internal Fdt2CommChannelProxy Clone()
        {
            return new Fdt2CommChannelProxy(_dtmContainer, _channelInfo);
        }

        #region Events and handlers

        /// <summary>
        /// Reports each progress step as a DTM progress event, then wraps the intermediate device
        /// list as a provisional result for the optional progress callback.
        /// </summary>
        private void HandleScanProgressCallback(ProgressInfo<FdtList<DeviceScanInfo>> progress, object asyncState)
        {
            var scanAsyncState = asyncState as ScanAsyncState;
            if (scanAsyncState == null)
            {
                throw new ArgumentException("The async state should be a ScanAsyncSate.", nameof(progress));
            }

            _dtmContainer.RaiseDtmProgressEvent(progress.PercentComplete, progress.Message, true);

            if (scanAsyncState.ProgressCallback != null)
            {
                var scanResult = new Fdt2ScanResult(progress.IntermediateResult, ScanResult.resultStateEnum.provisional);
                scanAsyncState.ProgressCallback(this, _dtmContainer.DtmId, scanResult);
            }
        }

        /// <summary>
        /// Raises 100 percent progress, then ends the request. Success yields a final result, and
        /// an exception is packed into the result, so scan errors reach finishedCallback instead of
        /// being thrown.
        /// </summary>
        private void HandleScanAsyncCallback(IAsyncResult asyncResult)
        {
            var scanAsyncState = asyncResult.AsyncState as ScanAsyncState;
            if (scanAsyncState == null)
            {
                throw new ArgumentException("The async state should be a ScanAsyncSate.", nameof(asyncResult));
            }

            _dtmContainer.RaiseDtmProgressEvent(100, string.Empty, false);

            Fdt2ScanResult scanResult = null;
            try
            {
                var result = _communicationChannel.Scanning.EndScanRequest(asyncResult);
                scanResult = new Fdt2ScanResult(result, ScanResult.resultStateEnum.final);
            }
            catch (Exception exception)
            {
                scanResult = new Fdt2ScanResult(exception);
            }
            finally
            {
                // The callback runs before the async result and busy state are cleared, so a Scan
                // started from inside finishedCallback is refused as busy.
                scanAsyncState.FinishedCallback(this, _dtmContainer.DtmId, scanResult);
                _scanAsyncResult = null;
                _dtmContainer.SetDtmBusyState(false);
            }
        }

        #endregion

        #region scan state

        /// <summary>
        /// Carries the caller's two callbacks through the channel's async state object, so the
        /// handlers can find them without shared fields.
        /// </summary>
        private class ScanAsyncState
        {
            public ScanAsyncState(DTMScanResultHandler progressCallback, DTMScanResultHandler finishedCallback)
            {
                ProgressCallback = progressCallback;
                FinishedCallback = finishedCallback;
            }

            public DTMScanResultHandler ProgressCallback { get; private set; }

            public DTMScanResultHandler FinishedCallback { get; private set; }
        }

        #endregion
    }
}
