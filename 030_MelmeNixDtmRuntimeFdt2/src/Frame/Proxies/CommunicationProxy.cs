using Fdt;
using Fdt.Common;
using Fdt.Communication;
using System;

using System.Linq;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Proxies
{
    /// <summary>
    /// Communication instance wrapper allowing the host to wrap FDT 2.0 communication device and serve it to the DTM
    /// Instance of this class translates FDT 3.x calls of ICommunication to corresponding FDT 2.0 calls
    /// as defined by FDT 2.0 API.
    /// </summary>
    internal class CommunicationProxy : ICommunication
    {
        #region Constructors

        /// <summary>
        /// Constructor initializing wrapper with source instance to wrap
        /// </summary>
        /// <param name="communicationChannel">wrapped instance</param>
        public CommunicationProxy(ICommunicationChannel communicationChannel, Boolean cbRemap)
        {
            // The channel is kept alongside its communication object because the HART remapping in
            // BeginConnect queries its SupportedProtocols.
            _commChannel = communicationChannel;
            // The communication object is read once here, so later changes to the channel's
            // Communication property are not picked up.
            _nativeComm = communicationChannel.Communication;
            _remappingNeeded = cbRemap;
        }
        #endregion Constructors

        #region Command Functions

        /// <summary>
        /// Proxy function that starts asynchronous connect command. 
        /// Forwards calls to the actual FDT 2.0 instance
        /// See <see cref="ICommunication.BeginConnect"/> for additional information.
        /// </summary>
        /// <param name="connectInfo">parameters for open connection call</param>
        /// <param name="abortCallback">optional callback invoked when a message is aborted by the client and additional communication is necessary to abort the message</param>
        /// <param name="progressCallback">progress notification callback</param>
        /// <param name="asyncCallback">optional client callback for when command completes</param>
        /// <param name="asyncState">optional client data attached to command result</param>
        /// <returns>async result to be used with subsequent calls related to the operation.</returns>
        public IAsyncResult BeginConnect(ConnectRequest connectInfo,
            AbortCallback abortCallback, ProgressCallback progressCallback,
            AsyncCallback asyncCallback, Object asyncState)
        {
            // HART variant: map HART basic to HART FSK if the channel only supports HART FSK
            if (_remappingNeeded)
            {
                // Remapping happens only when all of these are true. The request asks for HART
                // basic, the channel offers no HART basic protocol, and it offers at least one
                // HART FSK protocol. In every other case the request is forwarded unchanged.
                var possibleProtocolIds = _commChannel.SupportedProtocols;
                if (HartOperations.IsHartBasic(connectInfo.ProtocolId))
                {
                    if (!possibleProtocolIds.Any(i => HartOperations.IsHartBasic(i.ProtocolId)))
                    {
                        if (possibleProtocolIds.Any(i => HartOperations.IsHartFsk(i.ProtocolId)))
                        {
                            // connectInfo is changed in place, so the caller's ConnectRequest
                            // object will carry the FSK protocol id after this call.
                            MelmeNix.Runtime.Utilities.HartOperations.ChangeBusProtocolIdFromHartBasicToHartFsk(connectInfo);
                        }
                    }
                }
            }

            // Every other member forwards directly to the native communication object without
            // translation.
            return _nativeComm.BeginConnect(connectInfo, abortCallback, progressCallback, asyncCallback, asyncState);
        }

        /// <summary>
        /// Proxy function that cancels asynchronous connect operation 
        /// Forwards calls to the actual FDT 2.0 instance
        /// See <see cref="ICommunication.CancelConnect"/> for additional information.
        /// </summary>
        /// <param name="ar">async result returned from async command initiation function call</param>
        public void CancelConnect(IAsyncResult ar)
        {
            _nativeComm.CancelConnect(ar);
        }

        /// <summary>
        /// Proxy function that ends asynchronous connect operation 
        /// Forwards calls to the actual FDT 2.0 instance
        /// See <see cref="ICommunication.EndConnect"/> for additional information.
        /// </summary>
        /// <param name="ar">async result returned from async command initiation function call</param>
        /// <returns>response from server</returns>
        public ConnectResponse EndConnect(IAsyncResult ar)
        {
            return _nativeComm.EndConnect(ar);
        }

        /// <summary>
        /// Proxy function that starts asynchronous communication request command. 
        /// Forwards calls to the actual FDT 2.0 instance
        /// See <see cref="ICommunication.BeginCommunicationRequest"/> for additional information.
        /// </summary>
        /// <param name="requests">Requests to be sent to the server</param>
        /// <param name="progressCallback">progress notification callback</param>
        /// <param name="asyncCallback">optional client callback for when command completes</param>
        /// <param name="asyncState">optional client data attached to command result</param>
        /// <returns>async result to be used with subsequent calls related to the operation.</returns>
        public IAsyncResult BeginCommunicationRequest(FdtList<TransactionRequest> requests,
            Guid channelId, ProgressCallback<FdtList<TransactionResponse>> progressCallback,
            AsyncCallback asyncCallback, Object asyncState)
        {
            return _nativeComm.BeginCommunicationRequest(requests, channelId, progressCallback, asyncCallback, asyncState);
        }

        /// <summary>
        /// Proxy function that cancels asynchronous communication request operation 
        /// Forwards calls to the actual FDT 2.0 instance
        /// See <see cref="ICommunication.CancelCommunicationRequest"/> for additional information.
        /// </summary>
        /// <param name="ar">async result returned from async command initiation function call</param>
        public void CancelCommunicationRequest(IAsyncResult ar)
        {
            _nativeComm.CancelCommunicationRequest(ar);
        }

        /// <summary>
        /// Proxy function that ends asynchronous communication request operation 
        /// Forwards calls to the actual FDT 2.0 instance
        /// See <see cref="ICommunication.EndCommunicationRequest"/> for additional information.
        /// </summary>
        /// <param name="ar">async result returned from async command initiation function call</param>
        /// <returns>responses from server</returns>
        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult ar)
        {
            return _nativeComm.EndCommunicationRequest(ar);
        }

        /// <summary>
        /// Proxy function that starts asynchronous disconnect command. 
        /// Forwards calls to the actual FDT 2.0 instance
        /// See <see cref="ICommunication.BeginDisconnect"/> for additional information.
        /// </summary>
        /// <param name="disconnectInfo">parameters for disconnect call</param>
        /// <param name="callback">progress notification callback</param>
        /// <param name="asyncCallback">optional client callback for when command completes</param>
        /// <param name="asyncState">optional client data attached to command result</param>
        /// <returns>async result to be used with subsequent calls related to the operation.</returns>
        public IAsyncResult BeginDisconnect(DisconnectRequest disconnectInfo,
            ProgressCallback callback, AsyncCallback asyncCallback, Object asyncState)
        {
            return _nativeComm.BeginDisconnect(disconnectInfo, callback, asyncCallback, asyncState);
        }

        /// <summary>
        /// Proxy function that ends asynchronous disconnect operation 
        /// Forwards calls to the actual FDT 2.0 instance
        /// See <see cref="ICommunication.EndDisconnect"/> for additional information.
        /// </summary>
        /// <param name="ar">async result returned from async command initiation function call</param>
        /// <returns>response from the server</returns>
        public DisconnectResponse EndDisconnect(IAsyncResult ar)
        {
            return _nativeComm.EndDisconnect(ar);
        }

        #endregion Command Functions

        #region member declaration

        ICommunicationChannel _commChannel;         // the channel that we acquired this communiation from
        ICommunication _nativeComm;                 // source instance
        Boolean _remappingNeeded;
        #endregion
    }
}
