/*
 * Bridges an FDT2 child's ICommunication calls onto the native FDT1 channel of a
 * CommChannelContainer, and routes that parent's IFdtCommunicationEvents callbacks back to the
 * waiting FDT2 async results. Each Begin method creates an async-result object and records it in a
 * pending list under the shared lock. It then turns the FDT2 data into protocol-specific XML,
 * using the transformer that IFdtInteropManager returns for the protocol id, and makes the FDT1
 * call on a thread-pool thread. FDT1 answers are matched by upper-case invoke id and complete
 * those results; the End methods block on them, map the XML back to FDT2 types and drop the
 * bookkeeping. Communication and disconnect requests are accepted only for a reference that
 * EndConnect has put into the connection list; EndDisconnect and OnAbort take it out again.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using System.Threading;

    using Fdt;
    using Fdt.Communication;
    using Fdt.Transformers;

    using global::MelmeNix.Runtime.Exceptions;
    using global::MelmeNix.Runtime.Resources;
    
    using Ralronex.Fdt100;

    /// <summary>
    /// This class implements the FDT2 ICommunication and forwards requests to the FDT1 equivalent.
    /// </summary>
    internal class Fdt2InteropCommunication : BaseAspects, ICommunication, IFdtCommunicationEvents
    {
        #region Private Fields

        /// <summary>
        /// Guards the pending request lists, the connection list and the id mapping. Not every
        /// access takes it: some FDT1 event handlers and the failure paths on pool
        /// threads touch the lists without it.
        /// </summary>
        private readonly object _pendingItemsLock = new object();

        /// <summary>
        /// All pending Fdt connections.
        /// </summary>
        private readonly List<Fdt2ConnectRequest> _pendingConnectRequests;

        /// <summary>
        /// The request to transform the ids.
        /// </summary>
        private readonly Dictionary<string, string> _requestIdMapping;

        /// <summary>
        /// A list of all pending disconnect requests.
        /// </summary>
        private readonly List<Fdt2DisconnectRequest> _pendingDisconnectRequests;

        /// <summary>
        /// A list of all pending communications requests.
        /// </summary>
        private readonly List<Fdt2CommunicationRequest> _pendingCommunicationRequests;

        /// <summary>
        /// A list of all established connections.
        /// </summary>
        private readonly List<Fdt2Connection> _connections;

        /// <summary>
        /// A reference for the native parent FDT1 communication channel.
        /// </summary>
        private readonly CommChannelContainer _commChannelContainer;

        /// <summary>
        /// A logger used to log details of the Interop communication options.  This will only log if the log level is INFO or higher.
        /// </summary>
        private readonly InteropLogger _interopLogger;

        #endregion Private Fields

        #region Public Constructors

        /// <summary>
        /// Creates an instance of this class. 
        /// </summary>
        /// <param name="baseAspects"></param>
        /// <param name="commChannelContainer"></param>
        public Fdt2InteropCommunication(BaseAspects baseAspects, CommChannelContainer commChannelContainer)
            : base(baseAspects)
        {
            // The container is checked in a fixed order: null, then native FDT1 support, then at
            // least one supported protocol. Each failure throws before any field is assigned.
            if (commChannelContainer == null)
            {
                throw new ArgumentNullException("commChannelContainer");
            }

            if (!commChannelContainer.SupportsNativeFdt1Channel)
            {
                throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionCommChannelContainerNotFdt1Channel , "commChannelContainer");
            }

            if (commChannelContainer.SupportedProtocols.Count == 0)
            {
                throw new FdtInteropException(this, RuntimeFrameResources.FdtInteropExceptionNoSupportedProtocols);
            }

            _commChannelContainer = commChannelContainer;

            _pendingConnectRequests = new List<Fdt2ConnectRequest>();
            _pendingDisconnectRequests = new List<Fdt2DisconnectRequest>();
            _pendingCommunicationRequests = new List<Fdt2CommunicationRequest>();
            _connections = new List<Fdt2Connection>();
            _requestIdMapping = new Dictionary<string, string>();
            // TryCreate may give null, so every use of _interopLogger below is wrapped in a null
            // check and logging stays optional.
            _interopLogger = InteropLogger.TryCreate(this);
        }

        #endregion Public Constructors

        #region ICommunication Members

        /// <summary>
        /// Implements <see cref="ICommunication.BeginConnect" />.
        /// </summary>
        /// <param name="request"><see cref="ICommunication.BeginConnect" />.</param>
        /// <param name="abortCallback"><see cref="ICommunication.BeginConnect" />.</param>
        /// <param name="progress"><see cref="ICommunication.BeginConnect" />.</param>
        /// <param name="callback"><see cref="ICommunication.BeginConnect" />.</param>
        /// <param name="asyncState"><see cref="ICommunication.BeginConnect" />.</param>
        /// <returns>The connection result to monitor the outcome.</returns>
        IAsyncResult ICommunication.BeginConnect(
            ConnectRequest request,
            AbortCallback abortCallback,
            ProgressCallback progress,
            AsyncCallback callback,
            object asyncState)
        {

            string fieldbusFrame;
            // Each connect gets a fresh GUID in hyphenated "D" form, upper-cased;
            // OnConnectResponse upper-cases the id it receives, so the FDT1 side may answer in
            // either case and still match.
            string invokeId = Guid.NewGuid().ToString("D").ToUpperInvariant();
            // The FDT1 channel takes the protocol id as a string in the same upper-case hyphenated
            // GUID form.
            string protocolId = request.ProtocolId.ToString("D").ToUpperInvariant();

            // The result is registered before the transformation runs, so even a failed transform
            // leaves it in the pending list until EndConnect's finally block removes it.
            var asyncResult = new Fdt2ConnectRequest(callback, asyncState, invokeId, abortCallback, request.ProtocolId);
            lock (this._pendingItemsLock)
            {
                _pendingConnectRequests.Add(asyncResult);
            }

            if (_interopLogger != null)
            {
                _interopLogger.LogDataType("-> Incoming ConnectRequest from FDT2 child", request);
            }

            try
            {
                var manager = IocContainer.Resolve<IFdtInteropManager>();
                var transformer = manager.GetFdtCommunicationSchemaTransformer(request.ProtocolId);
                // The transformer's connect XML is passed through ProcessXml before it is sent as
                // the FDT1 fieldbus frame.
                fieldbusFrame = TransformerXmlHelper.ProcessXml( transformer.CreateConnectRequestXml(request));

            }
            catch (Exception ex)
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }

                // A transform failure is not thrown to the caller; it is stored on the returned
                // result, so BeginConnect still returns normally and the failure belongs to the
                // result.
                asyncResult.ForwardException(new FdtOperationFailedException(RuntimeFrameResources.FdtOperationFailedExceptionFailedToTransformConnectRequest, ex));
                return asyncResult;
            }

            // The FDT1 ConnectRequest runs on a pool thread, so BeginConnect returns at once; the
            // answer arrives later through OnConnectResponse.
            ThreadPool.QueueUserWorkItem(
                state => this.InvokeFdt1ConnectRequest(invokeId, protocolId, fieldbusFrame, asyncResult));

            return asyncResult;
        }

        /// <summary>
        /// This method cancels an asynchronous call to BeginConnect - {See FDT specifications}
        /// </summary>
        /// <param name="asyncResult"></param>
        /// <throws><see cref="FdtCancelFailedException"/>Cancel not permitted in one of the following cases: activity itself already cancelled, no cancel support.</throws>
        void ICommunication.CancelConnect(IAsyncResult asyncResult)
        {
            // Cancelling a connect is always refused with FdtCancelFailedException.
            throw new FdtCancelFailedException(RuntimeFrameResources.FdtCancelFailedExceptionCancelConnectNotSupportedInMixedTopologies);
        }

        /// <summary>
        /// Implements <see cref="ICommunication.EndConnect" />.
        /// </summary>
        /// <param name="asyncResult"><see cref="ICommunication.EndConnect" />.</param>
        /// <returns>The result of the connection.</returns>
        ConnectResponse ICommunication.EndConnect(IAsyncResult asyncResult)
        {
            string response;
            ConnectResponse transformedConnectResponse;
            // Only results created by BeginConnect are accepted; any other object throws before
            // the try block, so the finally cleanup does not run for it.
            var request = asyncResult as Fdt2ConnectRequest;
            FdtCommunicationSchemaTransformer transformer;
            if (request == null)
            {
                throw new FdtInvalidReferenceException();          
            }
            try
            {
                // Waits on the request and takes the FDT1 response XML that OnConnectResponse
                // handed to SetComplete.
                response = request.WaitForResult();
                try
                {
                    var fdtInteropManager = IocContainer.Resolve<IFdtInteropManager>();
                    transformer = fdtInteropManager.GetFdtCommunicationSchemaTransformer(request.ProtocolId);

                    // Check for an error result first, for instance CommunicationErrors::DeviceNotFound.
                    if (transformer.IsCommunicationError(response))
                    {
                        // An error reply is mapped to a CommunicationError and attached to the
                        // exception through OccuredError, so the FDT2 caller receives the FDT1
                        // error details.
                        var communicationError = transformer.CreateCommunicationErrorFromXml(response);
                        if (_interopLogger != null)
                        {
                            _interopLogger.LogDataType("The FDT1 connect response was mapped to a communication error. AN FdtCommunicationErrorException will be thrown.",communicationError);
                        }
                        var transformedCommunicationsException = new FdtCommunicationErrorException(RuntimeFrameResources.FdtCommunicationErrorExceptionFdt1DtmReturnedCommunicationError);

                        transformedCommunicationsException.OccuredError = communicationError;
                        throw transformedCommunicationsException;
                    }
                }
                catch (FdtCommunicationErrorException )
                {
                    // No Exception transformation for the transformed FdtCommunicationErrorException.
                    throw;
                }
                catch (Exception ex)
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogException(ex);
                    }

                    // Any other failure while resolving the transformer or testing for an error is
                    // wrapped as FdtOperationFailedException with the original as inner exception.
                    throw new FdtOperationFailedException(RuntimeFrameResources.FdtOperationExceptionFailedToTransformXmlResponseToFdt2DataType, ex);
                }

                try
                {
                    // Only a reply that is not an error gets here; its CommunicationReference
                    // becomes the key for every later request on this connection.
                    transformedConnectResponse = transformer.CreateConnectResponseFromXml(response);
                }
                catch (Exception ex)
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogException(ex);
                    }

                    throw new FdtOperationFailedException(RuntimeFrameResources.FdtOperationExceptionFailedToTransformXmlResponseToFdt2DataType, ex);
                }
                
                if (_interopLogger != null)
                {
                    _interopLogger.LogDataType(
                        "Transformed Connect Response going back to the FDT2 child.",
                        transformedConnectResponse);
                }



                var abortCallback = request.AbortCallback;

                lock (this._pendingItemsLock)
                {
                    // The connection keeps the abort callback given to BeginConnect and the
                    // protocol id. BeginCommunicationRequest and BeginDisconnect look it up by
                    // reference, and OnAbort calls the callback.
                    _connections.Add(new Fdt2Connection(transformedConnectResponse.CommunicationReference, abortCallback,request.ProtocolId));
                }
            }
            finally
            {
                lock (this._pendingItemsLock)
                {
                    // Runs on success and failure alike, so the pending request always leaves the
                    // list and is cleaned up under the lock.
                    _pendingConnectRequests.Remove(request);
                    request.Cleanup();
                }
            }

            return transformedConnectResponse;
        }

        /// <summary>
        /// Implements <see cref="ICommunication.BeginCommunicationRequest" />.
        /// </summary>
        /// <param name="request"><see cref="ICommunication.BeginCommunicationRequest" />.</param>
        /// <param name="communicationReference"><see cref="ICommunication.BeginCommunicationRequest" />.</param>
        /// <param name="progress"><see cref="ICommunication.BeginCommunicationRequest" />.</param>
        /// <param name="callback"><see cref="ICommunication.BeginCommunicationRequest" />.</param>
        /// <param name="asyncState"><see cref="ICommunication.BeginCommunicationRequest" />.</param>
        /// <returns>The operation result.</returns>
        IAsyncResult ICommunication.BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            try
            {
                if (request == null)
                {
                    throw new ArgumentNullException("request");
                }

                List<Fdt2Transaction> transactionInfos;
                FdtCommunicationSchemaTransformer transformer;
                Fdt2CommunicationRequest asyncResult;
                
                if (_interopLogger != null)
                {
                    _interopLogger.LogInfo("-> Incoming communication request from FDT2 child.");
                    // Each transaction is logged under its index, for example "#0" and "#1" for a
                    // two-item list.
                    for (int i = 0; i < request.Count; i++)
                    {
                        _interopLogger.LogDataType("#" + i.ToString(CultureInfo.InvariantCulture), request[i]);
                    }
                }

                lock (_pendingItemsLock)
                {

                    // An unknown reference throws ArgumentException; the outer catch logs it and
                    // rethrows it to the caller synchronously.
                    var connection = _connections.FirstOrDefault(it => it.CommunicationReference == communicationReference);
                    if (connection == null)
                    {
                        throw new ArgumentException("Invalid communication reference.", "communicationReference");
                    }

                    asyncResult = new Fdt2CommunicationRequest(communicationReference, connection.ProtocolId, callback, progress, asyncState);
                    // Once BeginDisconnect has flagged the connection, new requests are not sent;
                    // the returned result carries an FdtInvalidStateException instead.
                    if (connection.DisconnectPending)
                    {
                        if (_interopLogger != null)
                        {
                            _interopLogger.LogInfo("A disconnect call for this connection is already pending.");
                        }
                        asyncResult.ForwardException(new FdtInvalidStateException("A disconnect call for this connection is already pending."));
                        return asyncResult;
                    }

                    try
                    {
                        var manager = IocContainer.Resolve<IFdtInteropManager>();
                        transformer = manager.GetFdtCommunicationSchemaTransformer(connection.ProtocolId);
                        transactionInfos = new List<Fdt2Transaction>();
						
                        foreach (var transactionRequest in request)
                        {
                            // Every transaction gets its own invoke id. The mapping from that id
                            // to the FDT2 transaction Id lets OnTransactionResponse restore the
                            // caller's Id, because FDT1 only knows the invoke id.
                            var invokeId = Guid.NewGuid().ToString("D").ToUpperInvariant();
                            this._requestIdMapping.Add(invokeId,transactionRequest.Id);
                            var fieldbusXml = TransformerXmlHelper.ProcessXml( transformer.CreateTransactionRequestXml(transactionRequest,communicationReference));

                            // For FF H1 connections, FMS transactions need the FMS communication
                            // reference written into the FDT1 XML next to the connection
                            // reference.
                            if (connection.ProtocolId == FFOperations.FFH1ProtocolId)
                            {
                                if (FFOperations.IsFmsTransactionType(transactionRequest, "FFFmsTransactionRequest"))
                                {
                                    Guid fmsCommunicationReference = FFOperations.GetFmsCommunicationReference(transactionRequest);

                                    fieldbusXml = FFOperations.SetReferencesInFdt1Xml(fieldbusXml, communicationReference,fmsCommunicationReference);
                                }
                            }

                            // Each transaction starts as not complete; AbortCommunicationRequests
                            // later answers only the ones still in that state.
                            var info = new Fdt2Transaction
                                           {
                                               IsComplete = false, 
                                               TransactionRequest = transactionRequest,
                                               InvokeId = invokeId,
                                               FieldbusFrame = fieldbusXml
                                           };
                            
                            transactionInfos.Add(info);

                        }
                    }
                    catch (Exception ex)
                    {
                        if (_interopLogger != null)
                        {
                            _interopLogger.LogException(ex);
                        }

                        // If any transaction fails to transform, none of the list is sent; the
                        // failure is forwarded on the result, which was never added to the pending
                        // list.
                        asyncResult.ForwardException(new FdtOperationFailedException(RuntimeFrameResources.FdtOperationFailedExceptionFailedToTransformTransactionRequest, ex));
                        return asyncResult;
                    }

                    // The transactions are attached and the result is registered under the lock
                    // before the FDT1 calls are queued, so OnTransactionResponse can find it
                    // through ContainsRequest.
                    asyncResult.SetRequest(transactionInfos);
                    _pendingCommunicationRequests.Add(asyncResult);
                }

                // A single pool work item sends all transactions of this request, one after
                // another.
                ThreadPool.QueueUserWorkItem(
                        state =>
                        this.InvokeFdt1CommunicationRequest(communicationReference, transactionInfos, transformer, asyncResult));

                return asyncResult;
            }
            catch (Exception ex)
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }

                // Logs and rethrows, so a null request or unknown reference reaches the caller of
                // BeginCommunicationRequest directly.
                throw;
            }
        }

        /// <summary>
        /// CancelCommunicationRequest is not supported for mixed topologies.
        /// </summary>
        /// <param name="asyncResult"><see cref="ICommunication.CancelCommunicationRequest" />.</param>
        void ICommunication.CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            // Cancelling a communication request is always refused with FdtCancelFailedException.
            throw new FdtCancelFailedException(RuntimeFrameResources.FdtCancelFailedExceptionCancelCommunicationRequestNotSupportedInMixedTopologies);
        }

        /// <summary>
        /// Implements <see cref="ICommunication.EndCommunicationRequest" />.
        /// </summary>
        /// <param name="asyncResult"><see cref="ICommunication.EndCommunicationRequest" />.</param>
        /// <returns>The communication result.</returns>
        FdtList<TransactionResponse> ICommunication.EndCommunicationRequest(IAsyncResult asyncResult)
        {
            Fdt2CommunicationRequest req = null;

            req = asyncResult as Fdt2CommunicationRequest;
            if (req == null)
            {
                throw new FdtInvalidReferenceException(RuntimeFrameResources.FdtInvalidReferenceExceptionForExpectedType);    
            }
            try
            {
                // Blocks on the result's wait handle, then ThrowForwardedException runs before the
                // responses are read or returned.
                req.AsyncWaitHandle.WaitOne();
                req.ThrowForwardedException();
                if (_interopLogger != null)
                {
                    _interopLogger.LogInfo("-> Returning transformed communication responses to FDT2 Child DTM");
                    for (int i = 0; i < req.Response.Count; i++)
                    {
                        _interopLogger.LogDataType("#" + i.ToString(CultureInfo.InvariantCulture), req.Response[i]);
                    }
                }

                return req.Response;
            }
            catch (Exception ex)
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }
                throw;
            }
            finally
            {
                // In the finally block, so a request that ended with an exception also leaves the
                // pending list; a wrong result type throws before the try and never gets here.
                lock (this._pendingItemsLock)
                {
                    _pendingCommunicationRequests.Remove(req);
                }
            }
        }

        /// <summary>
        /// Implements <see cref="ICommunication.BeginDisconnect" />.
        /// </summary>
        /// <param name="request"><see cref="ICommunication.BeginDisconnect" />.</param>
        /// <param name="progress"><see cref="ICommunication.BeginDisconnect" />.</param>
        /// <param name="callback"><see cref="ICommunication.BeginDisconnect" />.</param>
        /// <param name="asyncState"><see cref="ICommunication.BeginDisconnect" />.</param>
        /// <returns>The async operation object.</returns>
        IAsyncResult ICommunication.BeginDisconnect(DisconnectRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            try
            {
                if (request == null)
                {
                    throw new ArgumentNullException("request");
                }

                Fdt2DisconnectRequest asyncResult;
                lock (this._pendingItemsLock)
                {
                    // An unknown reference throws ArgumentException, named after the request
                    // parameter, and is logged and rethrown by the outer catch.
                    var connection = _connections.FirstOrDefault(it => it.CommunicationReference == request.CommunicationReference);
                    if (connection == null)
                    {
                        throw new ArgumentException("Invalid communication reference.", "request");
                    }

                    if (_interopLogger != null)
                    {
                        _interopLogger.LogDataType("-> Incoming DisconnectRequest from FDT2 child",
                                      request);
                    }
                    // Set under the same lock that BeginCommunicationRequest holds while it checks
                    // the flag, so no communication request for this reference can be accepted
                    // after this point.
                    connection.DisconnectPending = true;

                    var invokeId = Guid.NewGuid().ToString("D").ToUpperInvariant();
                    asyncResult = new Fdt2DisconnectRequest(request.CommunicationReference, callback, asyncState, invokeId);
                    _pendingDisconnectRequests.Add(asyncResult);

                    // The pool thread runs HandleBeginDisconnect later; the result is already in
                    // the pending list, so OnDisconnectResponse can match it by invoke id.
                    ThreadPool.QueueUserWorkItem(
                                state => this.HandleBeginDisconnect(request, connection, asyncResult, invokeId));
                }

                return asyncResult;
            }
            catch (Exception ex)
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }

                throw;
            }
        }

        /// <summary>
        /// Runs on a pool thread, and AbortPendingTransactions picks the path. For an orderly
        /// disconnect it builds disconnect XML, waits for all pending communication requests on the
        /// reference, then calls FDT1 DisconnectRequest, whose answer comes through
        /// OnDisconnectResponse. For an abort it builds abort XML, answers unfinished transactions
        /// as aborted, calls FDT1 Abort and completes the result itself. Failures are forwarded on
        /// the result, not thrown.
        /// </summary>
        private void HandleBeginDisconnect(DisconnectRequest request, Fdt2Connection connection, Fdt2DisconnectRequest asyncResult, string invokeId)
        {
            string requestXml;
            bool isAbort;
            
            try
            {
                var manager = IocContainer.Resolve<IFdtInteropManager>();
                var transformer = manager.GetFdtCommunicationSchemaTransformer(connection.ProtocolId);

                if (!request.AbortPendingTransactions)
                {
                    isAbort = false;
                    requestXml = TransformerXmlHelper.ProcessXml( transformer.CreateDisconnectRequestXml(request));
                    // The wait comes before the FDT1 call, so the disconnect is sent only after
                    // every pending communication request on this reference has signalled; the
                    // pool thread blocks until then.
                    WaitForCommunicationRequests(request.CommunicationReference);
                }
                else
                {
                    isAbort = true;
                    requestXml = TransformerXmlHelper.ProcessXml( transformer.CreateAbortXml(request.CommunicationReference));
                    // Unfinished transactions are answered with Aborted errors before FDT1 Abort
                    // is called.
                    AbortCommunicationRequests(request.CommunicationReference);
                }
            }
            catch (Exception ex)
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }

                // A failure in building the XML or waiting is forwarded, and the FDT1 channel is
                // not called at all.
                asyncResult.ForwardException(new FdtOperationFailedException(RuntimeFrameResources.FdtOperationFailedExceptionFailedToTransformDisconnectRequest, ex));
                return;
            }

            try
            {
                if (!isAbort)
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogXml("<- Calling Disconnect() on FDT1 parentChannel",requestXml);
                    }
                    var result = this._commChannelContainer.Fdt1CommunicationChannel.DisconnectRequest(invokeId, requestXml);
                    // A false return drops the request from the pending list and forwards a
                    // failure; on true the result stays pending until OnDisconnectResponse
                    // completes it.
                    if (!result)
                    {
                        if (_interopLogger != null)
                        {
                            _interopLogger.LogInfo("!! Disconnect() returned false");
                        }
                        _pendingDisconnectRequests.Remove(asyncResult);
                        asyncResult.ForwardException(new FdtOperationFailedException(RuntimeFrameResources.FdtOperationFailedExceptionDisconnectRequestCallReturnedFalse));
                    }
                }
                else
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogXml("<- Calling Abort() on FDT1 parentChannel", requestXml);
                    }
                    this._commChannelContainer.Fdt1CommunicationChannel.Abort(requestXml);
                    asyncResult.IsAbort = true;
                    // No FDT1 reply is awaited for an abort, so the result is completed here with
                    // IsAbort set, which EndDisconnect reads.
                    asyncResult.SetComplete();
                }
            }
            catch (Exception ex)
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }

                // The message names the call that threw, "Abort" or "DisconnectRequest", formatted
                // into the resource text.
                asyncResult.ForwardException(
                    new FdtOperationFailedException(
                        String.Format(
                            CultureInfo.InvariantCulture,
                            RuntimeFrameResources.FdtOperationFailedExceptionCommunicationChannelRaisedAnException,
                            isAbort ? "Abort" : "DisconnectRequest"),
                        ex));
            }
        }

        /// <summary>
        /// Implements <see cref="ICommunication.EndDisconnect" />.
        /// </summary>
        /// <param name="asyncResult"><see cref="ICommunication.EndDisconnect" />.</param>
        /// <returns>The Disconnect respone object.</returns>
        DisconnectResponse ICommunication.EndDisconnect(IAsyncResult asyncResult)
        {
            FdtCommunicationSchemaTransformer transformer;
            string result;
            DisconnectResponse response;

            try
            {
                var request = asyncResult as Fdt2DisconnectRequest;
                if (request == null)
                {
                    throw new FdtInvalidReferenceException(RuntimeFrameResources.FdtInvalidReferenceExceptionForExpectedType);
                }

                // Waits for completion by OnDisconnectResponse, by the abort path, or by a
                // forwarded failure.
                result = request.WaitForResult();
                // Set when OnAbort handled this reference. OnAbort has already removed the
                // connection by then, so the caller gets FdtConnectionAbortedException instead of
                // a lookup failure.
                if (request.ConnectionAborted)
                {
                    throw new FdtConnectionAbortedException(RuntimeFrameResources.FdtConnectionAbortedExceptionReferencedConnectionWasAborted);
                }

                // The connection is still needed for its protocol id; if it is gone the call fails
                // with FdtOperationFailedException.
                var fdt2ConnectionInfo = _connections.FirstOrDefault(c => c.CommunicationReference == request.CommunicationReference);
                if (fdt2ConnectionInfo == null)
                {
                    throw new FdtOperationFailedException(
                        Resources.FdtInteropResources.Fdt2InteropCommunication003);
                }

                try
                {
                    var fdtInteropManager = IocContainer.Resolve<IFdtInteropManager>();
                    transformer = fdtInteropManager.GetFdtCommunicationSchemaTransformer(fdt2ConnectionInfo.ProtocolId);
                }
                catch (Exception ex)
                {
                    throw new FdtOperationFailedException(RuntimeFrameResources.FdtOperationExceptionFailedToTransformXmlResponseToFdt2DataType, ex);
                }

                try
                {
                    // The abort path ignores any returned XML and builds the response from the
                    // communication reference alone.
                    if (request.IsAbort)
                    {
                        response = transformer.CreateDisconnectResponseForAbort(request.CommunicationReference);
                        if (_interopLogger != null)
                        {
                            _interopLogger.LogDataType(
                                "Converting the disconnect response with call to CreateDisconnectResponseForAbort",
                                response);
                        }
                    }
                    else
                    {
                        // An error reply becomes FdtCommunicationErrorException with the raw XML
                        // appended to its message; the catch below wraps it as the inner exception
                        // of an FdtOperationFailedException.
                        if (transformer.IsCommunicationError(result))
                        {
                            throw new FdtCommunicationErrorException(
                                RuntimeFrameResources
                                    .FdtCommunicationErrorExceptionCommunicationChannelConnectRequestFailed + result);
                        }
                        response = transformer.CreateDisconnectResponseFromXml(result);
                        if (_interopLogger != null)
                        {
                            _interopLogger.LogDataType(
                                "Converting the disconnect response with call to CreateDisconnectResponseFromXml",
                                response);
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new FdtOperationFailedException(RuntimeFrameResources.FdtOperationExceptionFailedToTransformXmlResponseToFdt2DataType, ex);
                }

                // The disconnect request and the connection are removed only when a response was
                // built; after any exception above both stay in their lists.
                lock (this._pendingItemsLock)
                {
                    _pendingDisconnectRequests.Remove(request);
                    _connections.Remove(fdt2ConnectionInfo);
                }

                return response;
            }
            catch(Exception ex)
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }

                throw;
            }
        }

        #endregion ICommunication Members

        #region IFdtCommunicationEvents Members

        /// <summary>
        /// Implements <see cref="IFdtCommunicationEvents.OnAbort" />.
        /// </summary>
        /// <param name="communicationReference"><see cref="IFdtCommunicationEvents.OnAbort" />.</param>
        void IFdtCommunicationEvents.OnAbort(string communicationReference)
        {
            Guid communicationRefGuid;
            // A null, empty or non-GUID reference is ignored without any notice to the FDT2 side.
            if (String.IsNullOrEmpty(communicationReference))
            {
                return;
            }

            try
            {
                communicationRefGuid = new Guid(communicationReference);
            }
            catch (Exception)
            {
                // Invalid guid on abort.
                return;
            }

            Fdt2Connection currentConnection;
            lock (this._pendingItemsLock)
            {
                // Only the lookup holds the lock; the transformer and the abort callback run
                // outside it.
                currentConnection = _connections.FirstOrDefault(it => it.CommunicationReference == communicationRefGuid);
            }
            if (currentConnection != null)
            {
                AbortCallback abortCallback = currentConnection.AbortCallback;
                try
                {
                    var manager = IocContainer.Resolve<IFdtInteropManager>();
                    var transformer = manager.GetFdtCommunicationSchemaTransformer(currentConnection.ProtocolId);
                    // The transformer builds the message from the raw reference string, and
                    // AddDefaultAbortDetails ensures it carries at least one detail.
                    var abortMessage = transformer.CreateOnAbortMessage(communicationReference);
                    this.AddDefaultAbortDetails(abortMessage);
                    // Invokes the abort callback given to BeginConnect; any exception from
                    // building the message or from the callback is swallowed.
                    abortCallback(abortMessage);
                }
                catch
                {
                    // The connection is cleaned up in the finally block regardless of errors.
                }
                finally
                {
                    lock (this._pendingItemsLock)
                    {
                        // Removing the connection first stops new requests from being accepted.
                        // Unfinished transactions on the reference are then answered as aborted,
                        // and pending disconnects are marked so EndDisconnect throws
                        // FdtConnectionAbortedException.
                        _connections.Remove(currentConnection);
                    }
                    this.AbortCommunicationRequests(communicationRefGuid);
                    this.AbortDisconnectRequests(communicationRefGuid);
                }
            }
        }

        /// <summary>
        /// Implements <see cref="IFdtCommunicationEvents.OnConnectResponse" />.
        /// </summary>
        /// <param name="invokeId"><see cref="IFdtCommunicationEvents.OnConnectResponse" />.</param>
        /// <param name="response"><see cref="IFdtCommunicationEvents.OnConnectResponse" />.</param>
        void IFdtCommunicationEvents.OnConnectResponse(string invokeId, string response)
        {
            // An empty id or empty response is logged and dropped, so the matching connect request
            // gets no result from this call.
            if (String.IsNullOrEmpty(invokeId) || String.IsNullOrEmpty(response))
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogInfo("!! IFdtCommunicationEvents.OnConnectResponse was called with an empty string.");
                }
                return;
            }
            if (_interopLogger != null)
            {
                _interopLogger.LogXml("<- IFdtCommunicationEvents..OnConnectResponse call recevied",response);
            }
            // Upper-cased to match the invoke ids generated in BeginConnect.
            invokeId = invokeId.ToUpperInvariant();

            Fdt2ConnectRequest pendingRequest;
            lock (this._pendingItemsLock)
            {
                // Compares the request's InputData against the invoke id; an id with no pending
                // request is ignored.
                pendingRequest = _pendingConnectRequests.Where(it => it.InputData == invokeId).FirstOrDefault();
            }
            if (pendingRequest != null)
            {
                // Hands over the raw FDT1 XML; EndConnect does the transformation into FDT2 types.
                pendingRequest.SetComplete(response);
            }
        }

        /// <summary>
        /// Implements <see cref="IFdtCommunicationEvents.OnDisconnectResponse" />.
        /// </summary>
        /// <param name="invokeId"><see cref="IFdtCommunicationEvents.OnDisconnectResponse" />.</param>
        /// <param name="response"><see cref="IFdtCommunicationEvents.OnDisconnectResponse" />.</param>
        void IFdtCommunicationEvents.OnDisconnectResponse(string invokeId, string response)
        {
            try
            {
                // A null invoke id throws, and the catch logs it and rethrows to the FDT1 caller;
                // an empty string is not rejected and simply matches nothing.
                if (invokeId == null)
                {
                    throw new ArgumentNullException("invokeId");
                }

                if (this._interopLogger != null)
                {
                    _interopLogger.LogXml("-> OnDisconnectResponse from FDT1 parent",response);
                }
                invokeId = invokeId.ToUpperInvariant();
                // A response with no pending disconnect for its id is ignored.
                var pendingRequest = _pendingDisconnectRequests.Where(it => it.InputData == invokeId).FirstOrDefault();
                if (pendingRequest != null)
                {
                    pendingRequest.SetComplete(response);
                }
            }
            catch ( Exception ex)
            {
                if (this._interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }
                throw;
            }
        }

        /// <summary>
        /// Implements <see cref="IFdtCommunicationEvents.OnTransactionResponse" />.
        /// </summary>
        /// <param name="invokeId"><see cref="IFdtCommunicationEvents.OnTransactionResponse" />.</param>
        /// <param name="response"><see cref="IFdtCommunicationEvents.OnTransactionResponse" />.</param>
        void IFdtCommunicationEvents.OnTransactionResponse(string invokeId, string response)
        {
            // The outcome is gathered in these locals so that one branch after the try block
            // decides whether to set a response or an error response.
            Fdt2CommunicationRequest communicationRequest = null;
            bool isCommunicationError = false;
            TransactionResponse transformedRequest = null;
            CommunicationError communicationError = null;
            FdtCommunicationSchemaTransformer transformer = null;
            Exception transformException = null;

            try
            {
                // A missing invoke id is written to both the interop log and the event log, then
                // the response is dropped.
                if (String.IsNullOrEmpty(invokeId))
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogInfo("!!" + FdtInteropResources.Fdt2InteropCommunication001);
                    }
                    LogEvent(LogEventTypeEnum.error, global::MelmeNix.Runtime.Resources.FdtInteropResources.Fdt2InteropCommunication001);
                    return;
                }

                if (_interopLogger != null)
                {
                    _interopLogger.LogXml("-> Received Transaction Response from FDT1 parent",response);
                }
                invokeId = invokeId.ToUpperInvariant();

                // One communication request owns several invoke ids, so the owner is found through
                // ContainsRequest, not by an equality test.
                communicationRequest = _pendingCommunicationRequests.FirstOrDefault(it => it.ContainsRequest(invokeId));
                if (communicationRequest == null)
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogInfo("!!" + FdtInteropResources.Fdt2InteropCommunication002);
                    }
                    // The unmatched invoke id is formatted into the resource message for the event
                    // log.
                    string message = String.Format(
                        FdtInteropResources.Fdt2InteropCommunication002, invokeId);
                    LogEvent(LogEventTypeEnum.error, message);
                    return;
                }

                string fdt2RequestId = null;
                lock (this._pendingItemsLock)
                {
                    // The mapping entry is consumed on first use, so a second response for the
                    // same invoke id leaves fdt2RequestId null.
                    if (this._requestIdMapping.ContainsKey(invokeId))
                    {
                        fdt2RequestId = this._requestIdMapping[invokeId];
                        _requestIdMapping.Remove(invokeId);
                    }
                }
                var manager = IocContainer.Resolve<IFdtInteropManager>();
                transformer = manager.GetFdtCommunicationSchemaTransformer(communicationRequest.ProtocolId);
                isCommunicationError = transformer.IsCommunicationError(response);


                if (!isCommunicationError)
                {
                    transformedRequest = transformer.CreateTransactionResponseFromXml(response);
                    // Restores the Id the FDT2 child gave the transaction; for FF H1 the
                    // connection reference is also copied onto the response.
                    transformedRequest.Id = fdt2RequestId;
                    if (communicationRequest.ProtocolId == FFOperations.FFH1ProtocolId)
                    {
                        transformedRequest.CommunicationReference = communicationRequest.CommunicationReference;
                    }
                }
                else
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogInfo("transformer.IsCommunicationError(response) returned TRUE");
                    }
                    communicationError = transformer.CreateCommunicationErrorFromXml(response);
                }
            }
            catch (Exception ex)
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }
                transformException = ex;
                // A transform failure is handled like a communication error, and
                // transformException records it so the second error branch below can report it.
                isCommunicationError = true;
            }


            if (!isCommunicationError)
            {
                // A successful response is recorded under its invoke id on the owning request.
                communicationRequest.SetResponse(invokeId, transformedRequest);
            }
            else
            {
                // FDT1 reported a communication error: an empty response for the original
                // transaction carries the mapped error and is recorded through SetErrorresponse.
                if (!String.IsNullOrEmpty(invokeId) && communicationRequest != null && communicationError != null)
                {
                    var transactionRequest = communicationRequest.GetRequest(invokeId);
                    var errorResponse =
                        transformer.CreateEmptyTransactionResponse(transactionRequest);

                    errorResponse.CommunicationReference = communicationRequest.CommunicationReference;
                    errorResponse.ErrorInformation = communicationError;

                    communicationRequest.SetErrorresponse(invokeId, errorResponse);
                    return;
                }

                // The transformation threw: the error is of kind Other, tagged with the system GUI
                // label, with the exception message as descriptor. If the exception came before
                // the owning request was found, neither branch runs and nothing is recorded.
                if (!String.IsNullOrEmpty(invokeId) && communicationRequest != null && transformException != null)
                {
                    var extendedError = new CommunicationError(
                        CommunicationErrors.Other, _commChannelContainer.DtmSystemGuiLabel)
                                            {
                                              ErrorDescriptor = transformException.Message
                                            };

                    var transactionRequest = communicationRequest.GetRequest(invokeId);
                    var errorResponse =
                        transformer.CreateEmptyTransactionResponse(transactionRequest);
                    errorResponse.CommunicationReference = communicationRequest.CommunicationReference;
                    errorResponse.ErrorInformation = extendedError;

                    communicationRequest.SetErrorresponse(invokeId, errorResponse);
                }
            }
        }

        #endregion IFdtCommunicationEvents Members

        /// <summary>
        /// Makes sure the abort message has at least one detail. If there is none, it adds a
        /// generic mixed-topology detail labelled with the system GUI label, or "Unknown
        /// DtmSystemGuiLabel" when that label is null or empty.
        /// </summary>
        private void AddDefaultAbortDetails(AbortMessage abortMessage)
        {
            if (abortMessage.Details == null)
            {
                abortMessage.Details = new FdtList<AbortDetails>();
            }

            if (abortMessage.Details.Count == 0)
            {
                string guiLabel = _commChannelContainer.DtmSystemGuiLabel;
                if (String.IsNullOrEmpty(guiLabel))
                {
                    guiLabel = "Unknown DtmSystemGuiLabel";
                }
                var abortDetail = new AbortDetails("Unknown cause of abort due to mixed topology.", guiLabel);
                abortMessage.Details.Add(abortDetail);
            }
        }

        #region Private Methods
        /// <summary>
        /// Removes every pending disconnect for the reference from the list and calls
        /// OnConnectionAborted on each, which EndDisconnect later sees through ConnectionAborted.
        /// </summary>
        private void AbortDisconnectRequests(Guid communicationRefGuid)
        {
            // The matching items are taken out under the lock and told of the abort after it.
            List<Fdt2DisconnectRequest> pendingDisconnect;
            lock (this._pendingItemsLock)
            {
                // ToList copies the matches first, so items are removed from the list while the
                // copy, not the list itself, is being iterated.
                pendingDisconnect = this._pendingDisconnectRequests.Where(it => it.CommunicationReference == communicationRefGuid).ToList();
                pendingDisconnect.ForEach(it => this._pendingDisconnectRequests.Remove(it));
            }
            foreach (var disconnectItem in pendingDisconnect)
            {
                disconnectItem.OnConnectionAborted();
            }
        }
        
        /// <summary>
        /// Answers every unfinished transaction of each pending communication request on the
        /// reference with an empty response carrying an Aborted error. The requests themselves stay
        /// in the pending list for EndCommunicationRequest to remove.
        /// </summary>
        private void AbortCommunicationRequests(Guid communicationRefGuid)
        {
            List<Fdt2CommunicationRequest> pendingCommunicationRequests;
            // Only the snapshot of matching requests is taken under the lock; responses are set
            // after it is released.
            lock (this._pendingItemsLock)
            {
                pendingCommunicationRequests = _pendingCommunicationRequests.Where(it => it.CommunicationReference == communicationRefGuid).ToList();
            }
            foreach ( var commRequest in pendingCommunicationRequests)
            {
                var manager = IocContainer.Resolve<IFdtInteropManager>();
                var transformer = manager.GetFdtCommunicationSchemaTransformer(commRequest.ProtocolId);

                foreach ( var transaction in commRequest.Request)
                {
                    // Transactions that already have a response keep it; only incomplete ones are
                    // overwritten with the abort error.
                    if ( !transaction.IsComplete)
                    {
                        var errorResponse = transformer.CreateEmptyTransactionResponse( transaction.TransactionRequest);
                        errorResponse.ErrorInformation = new CommunicationError(CommunicationErrors.Aborted, "TODO");
                        commRequest.SetResponse( transaction.InvokeId, errorResponse);
                    }
                }
            }
        }
        
        /// <summary>
        /// Blocks until the wait handles of all pending communication requests for the reference
        /// are signalled; there is no timeout.
        /// </summary>
        private void WaitForCommunicationRequests( Guid communicationReference)
        {
            // Where is lazy, so the pending list is read when the foreach below enumerates it.
            var pendingCommunicationRequests = _pendingCommunicationRequests.Where(it => it.CommunicationReference == communicationReference);
            List<WaitHandle> handles = new List<WaitHandle>();
            foreach ( var commRequest in pendingCommunicationRequests)
            {
                handles.Add(commRequest.AsyncWaitHandle);
            }

            // The count check matters because WaitHandle.WaitAll throws on an empty array; with no
            // pending requests the method returns at once.
            if (handles.Count > 0)
            {
                WaitHandle.WaitAll(handles.ToArray());
            }
        }

        /// <summary>
        /// Runs on a pool thread and passes this object, which implements IFdtCommunicationEvents,
        /// to the FDT1 ConnectRequest so that the parent can call back into it.
        /// </summary>
        private void InvokeFdt1ConnectRequest(
            string invokeId, string protocolId, string fieldbusFrame, Fdt2ConnectRequest asyncResult)
        {
            try
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogXml("Sending transformed connect request xml to FDT1 parent",fieldbusFrame);
                }
                var result = _commChannelContainer.Fdt1CommunicationChannel.ConnectRequest(
                    this, invokeId, protocolId, fieldbusFrame);
                // On a false return the request is taken out of the pending list and refused with
                // FdtConnectRefusedException; on true it waits for OnConnectResponse.
                if (!result)
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogInfo("!!! The connect request method of teh FDT1 parent channel returned FALSE.");
                    }
                    _pendingConnectRequests.Remove(asyncResult);
                    asyncResult.ForwardException(new FdtConnectRefusedException(RuntimeFrameResources.FdtOperationFailedExceptionConnectRequestReturnedFalse));
                }
            }
            catch (Exception ex)
            {
                if (_interopLogger != null)
                {
                    _interopLogger.LogException(ex);
                }
                // A thrown exception is forwarded as FdtOperationFailedException naming
                // "ConnectRequest", and the request stays in the pending list until EndConnect's
                // finally removes it.
                asyncResult.ForwardException(
                    new FdtOperationFailedException(
                        String.Format(
                            CultureInfo.InvariantCulture,
                            RuntimeFrameResources.FdtOperationFailedExceptionCommunicationChannelRaisedAnException,
                            "ConnectRequest"),
                        ex));
            }
        }

        /// <summary>
        /// Sends the transactions one at a time in list order. A false return or an exception
        /// becomes an error response for that invoke id only, and the remaining transactions are
        /// still sent.
        /// </summary>
        private void InvokeFdt1CommunicationRequest(
            Guid communicationReference, IEnumerable<Fdt2Transaction> transactionInfos,
            FdtCommunicationSchemaTransformer transformer,  Fdt2CommunicationRequest asyncResult)
        {
            foreach ( var trans in transactionInfos)
            {

                try
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogXml("Sending transaction xml to FDT1 communication DTM",trans.FieldbusFrame);
                    }
                        var result =
                            _commChannelContainer.Fdt1CommunicationChannel.TransactionRequest(
                                trans.InvokeId, trans.FieldbusFrame);
                        if ( !result)
                        {
                            if (_interopLogger != null)
                            {
                                _interopLogger.LogInfo("!! TransactionRequest call on FDT1 parent returned false.");
                            }
                            var errorResponse = transformer.CreateEmptyTransactionResponse(trans.TransactionRequest);
                            errorResponse.CommunicationReference = communicationReference;
                            // The FDT2 Id is set directly from the transaction, since
                            // OnTransactionResponse, which reads the id mapping, never runs for
                            // this invoke id.
                            errorResponse.Id = trans.TransactionRequest.Id;
                            errorResponse.ErrorInformation = new CommunicationError(CommunicationErrors.Other, _commChannelContainer.DtmSystemGuiLabel);
                            errorResponse.ErrorInformation.ErrorDescriptor = RuntimeFrameResources.CommunicationErrorTransactionRequestCallReturnedFalse;
                            // A per-iteration local, so the queued lambda records the error under
                            // this transaction's invoke id and not a later one.
                            var invokeId = trans.InvokeId;
                            // On a false return the error response is recorded from a separate
                            // pool work item; on an exception it is recorded directly on this
                            // thread.
                            ThreadPool.QueueUserWorkItem(state => asyncResult.SetErrorresponse(invokeId, errorResponse));
                        }
                }
                catch (Exception ex)
                {
                    if (_interopLogger != null)
                    {
                        _interopLogger.LogException(ex);
                    }
                    var errorResponse = transformer.CreateEmptyTransactionResponse(trans.TransactionRequest);
                    errorResponse.CommunicationReference = communicationReference;
                    errorResponse.Id = trans.TransactionRequest.Id;
                    errorResponse.ErrorInformation = new CommunicationError(CommunicationErrors.Other, _commChannelContainer.DtmSystemGuiLabel);
                    errorResponse.ErrorInformation.ErrorDescriptor = String.Format(
                        CultureInfo.InvariantCulture, RuntimeFrameResources.CommunicationErrorTransactionRequestCallRaisedException,
                        ex.Message);
                    var invokeId = trans.InvokeId;
                    asyncResult.SetErrorresponse(invokeId, errorResponse);

                }

            }
        }

        #endregion Private Methods
    }
}
