/*
 * Wraps an ICommunication so each connect, communication request and disconnect call is reported
 * to a CommunicationLoggerFdt2, while the call itself is forwarded unchanged to the wrapped
 * instance. Begin and Cancel methods pass the request to the logger before forwarding. End methods
 * forward first and then log what came back, so an operation is logged as ended only when it
 * completed. In every method, an exception thrown by the wrapped call or by the logger is passed
 * to LogException and then rethrown.
 */
using System;
using Fdt;
using Fdt.Common;
using Fdt.Communication;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Proxies
{
    /// <summary>
    /// Wrapper for instances of the ICommunication interface providing logging of Function invocations.
    /// See ICommunication for interface documentation.
    /// </summary>
    internal class LoggingCommunicationProxy : ICommunication
    {
        #region Ctors

        /// <summary>
        /// The device and port type strings are only handed to the logger; the wrapped instance is
        /// kept as given and receives every call.
        /// </summary>
        public LoggingCommunicationProxy(ICommunication nativeComm, String devType, String portType)
        {
            _communication = nativeComm;

            // event logging setup
            _commLogger = new CommunicationLoggerFdt2(devType, portType);
        }

        #endregion Ctors

        public IAsyncResult BeginConnect(ConnectRequest connectInfo,
            AbortCallback abortCallback, ProgressCallback progressCallback,
            AsyncCallback asyncCallback, Object asyncState)
        {
            // Logging comes before the forward, so a request is recorded even when the wrapped
            // BeginConnect throws; that exception then also reaches LogException.
            try
            {
                // logging
                _commLogger.LogBeginConnect(connectInfo);

                return _communication.BeginConnect(connectInfo, abortCallback, progressCallback, asyncCallback, asyncState);
            }
            catch (Exception ex)
            {
                // logging
                _commLogger.LogException(ex);

                // A bare throw keeps the original stack trace, so callers see the wrapped
                // instance's exception rather than one raised by the proxy.
                throw;
            }
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            // A cancel carries no request details to log, so only the cancellation itself is
            // reported before the async result is forwarded.
            try
            {
                // logging
                _commLogger.LogCancelConnect();

                _communication.CancelConnect(asyncResult);
            }
            catch (Exception ex)
            {
                // logging
                _commLogger.LogException(ex);

                throw;
            }
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            try
            {
                // The response is fetched before logging, so if EndConnect throws, LogEndConnect
                // is skipped and only the exception is logged.
                var connectResponse = _communication.EndConnect(asyncResult);

                // logging
                _commLogger.LogEndConnect(connectResponse);

                return connectResponse;
            }
            catch (Exception ex)
            {
                // logging
                _commLogger.LogException(ex);

                throw;
            }
        }

        public IAsyncResult BeginCommunicationRequest(FdtList<TransactionRequest> requests,
            Guid channelId, ProgressCallback<FdtList<TransactionResponse>> progressCallback,
            AsyncCallback asyncCallback, Object asyncState)
        {
            try
            {
                // logging
                _commLogger.LogBeginCommunicationRequest(requests, channelId);

                // The request list and channel id are logged before the call, so the log shows
                // what was to be sent even when sending fails.
                return _communication.BeginCommunicationRequest(requests, channelId, progressCallback, asyncCallback, asyncState);
            }
            catch (Exception ex)
            {
                // logging
                _commLogger.LogException(ex);

                throw;
            }
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            try
            {
                // logging
                _commLogger.LogCancelCommunication();

                _communication.CancelCommunicationRequest(asyncResult);
            }
            catch (Exception ex)
            {
                // logging
                _commLogger.LogException(ex);

                throw;
            }
        }

        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            try
            {
                // The responses are logged only after the wrapped call returns them, and are then
                // handed back unchanged.
                var transactionResponses = _communication.EndCommunicationRequest(asyncResult);

                // logging
                _commLogger.LogEndCommunicationRequest(transactionResponses);

                return transactionResponses;
            }
            catch (Exception ex)
            {
                // logging
                _commLogger.LogException(ex);

                throw;
            }
        }

        public IAsyncResult BeginDisconnect(DisconnectRequest disconnectInfo,
            ProgressCallback progressCallback, AsyncCallback asyncCallback, Object asyncState)
        {
            try
            {
                // logging
                _commLogger.LogBeginDisconnect(disconnectInfo);

                return _communication.BeginDisconnect(disconnectInfo, progressCallback, asyncCallback, asyncState);
            }
            catch (Exception ex)
            {
                // logging
                _commLogger.LogException(ex);

                throw;
            }
        }

        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            try
            {
                // Unlike EndConnect, the disconnect response is not passed to the logger; only the
                // completion is reported.
                var disconnectResponse = _communication.EndDisconnect(asyncResult);

                // logging
                _commLogger.LogEndDisconnect();

                return disconnectResponse;
            }
            catch (Exception ex)
            {
                // logging
                _commLogger.LogException(ex);

                throw;
            }
        }

        #region member declaration

        private ICommunication _communication;
        /// <summary>
        /// Created in the constructor and used by every method for both requests and exceptions.
        /// </summary>
        private CommunicationLoggerFdt2 _commLogger;

        #endregion
    }
}
