using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using MelmeNix.DtmInterop;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.DtmRuntime;
using Ralronex.Fdt100;

#region COMMUNICATION OBJECT
internal sealed partial class FdtCommunicator : EventLogBase, IFdtCommunicationEvents, IChannelHost, IContextBinder, ICommunication, ISubscription
	{
		/// <summary>
		/// Pending connects keyed by the value returned from GetDeviceAddress, which QueueRequest
		/// stores and OnConnectResponse looks up by the standardized invoke id. A second connect
		/// with the same key overwrites the first entry, so only the last one can be matched.
		/// </summary>
		private readonly Dictionary<string, ConnectAsyncResult> pendingConnectResults;
		/// <summary>
		/// Single lock guarding every list and the dictionary below. OnAbort and
		/// CancelPendingDisconnects take it as well when they touch lstConnRequests and
		/// lstDisconnectReqInitiated.
		/// </summary>
		private readonly object lockObject;
		/// <summary>
		/// Operations registered through IChannelHost. OnTransactionResponse looks them up here by
		/// invoke id, so an operation must be registered before FDT1 can answer it.
		/// </summary>
		private readonly List<AsyncOperationBase> lstManual_Transactions;
		private readonly List<DisconnectAsyncResult> lstDisconnectReqInitiated;
		private readonly List<TransactionAsyncResult> lstCommunicateRequests;
		private readonly List<SubscribeAsyncResult> lstpSubscribes;
		/// <summary>
		/// Open sessions. A session is only added in EndConnect, so a reference is unknown to the
		/// Begin methods until the client has completed the connect.
		/// </summary>
		private readonly List<ClientSession> lstConnRequests;
		private readonly IInteropLogger interopLogger;
		private readonly Ralronex.Fdt100.IFdtCommunication Fdt1Communication;

		#region CONSTRUCTOR

		/// <summary>
		/// Initializes a new instance of the <see cref="FdtCommunicator" /> class.
		/// </summary>
		/// <param name="aspects">The base aspects.</param>
		/// <param name="tunnelledComponent">The main Fdt1 DTM instance.</param>
		/// <exception cref="ArgumentNullException">Main DTM instance is not valid (null)</exception>
		/// <exception cref="FdtInteropException">FDT1 instance does not support the interop range to FDT2.</exception>
		public FdtCommunicator(IBaseAspects aspects,
			ICommChannelContainerFdt1 tunnelledComponent)
			: base(aspects)
		{
			// Created before the argument checks so the lock object exists even though the checks
			// throw afterwards.
			lockObject = new Object();

			if (tunnelledComponent == null)
			{
				throw new ArgumentNullException("tunnelledComponent");
			}

			// The tunnelled DTM must expose a protocol this interop supports. Otherwise
			// construction fails before any channel reference is taken.
			if (!tunnelledComponent.HasSupportedProtocol)
			{
				throw new FdtInteropException(this, ResourceMessages.GetLocalizedText065());
			}

			this.CommChannelContainer = tunnelledComponent;

			// A missing FDT1 channel is reported as an ArgumentException on tunnelledComponent,
			// not as a null reference later.
			this.Fdt1Communication = this.CommChannelContainer.Fdt1CommunicationChannel
			                         ?? throw new ArgumentException(ResourceMessages.GetLocalizedText015(),
				                         "tunnelledComponent");

            pendingConnectResults = new Dictionary<string, ConnectAsyncResult>();

            // Init list:
			lstManual_Transactions = new List<AsyncOperationBase>();
			lstCommunicateRequests = new List<TransactionAsyncResult>();
			lstDisconnectReqInitiated = new List<DisconnectAsyncResult>();

            // pending subscription lists
            lstpSubscribes = new List<SubscribeAsyncResult>();

            //connected request list
            lstConnRequests = new List<ClientSession>();

            // Resolved as optional (false), so interopLogger may be null. Every use is
            // null-checked for that reason.
            interopLogger = IocContainer.Resolve<IInteropLogger>(false);
		}

		#endregion

		#region CHANNEL HOST

		/// <summary>
		/// Gets the GUI label of the tunnelled DTM.
		/// </summary>
		public string GetTitle()
		{
			return CommChannelContainer.DtmSystemGuiLabel;
		}

		/// <summary>
		/// Gets the interop logger.
		/// </summary>
		public IInteropLogger GetLogger()
		{
			return interopLogger;
		}

		/// <summary>
		/// Gets the binder used for registering subscriptions.
		/// </summary>
		public IContextBinder GetContextBinder()
		{
			return this;
		}

		#endregion

		#region IMPLEMENTATION OF ICommunication

		/// <summary>
		/// The communication channel between the DTMs and devices. It is used to establish communications on
		/// the communications channel and configure the communication parameters.
		/// The Client has to wait on AsyncWaitHandle before calling EndConnect.
		/// </summary>
		/// <param name="request">Pointer to a request to connect to the device.</param>
		/// <param name="abortFunc">A function that will be called if an abort occurs.</param>
		/// <param name="progressFunc">The function to be called to update the progress indicator.</param>
		/// <param name="callback">The callback.</param>
		/// <param name="asyncState" />
		/// <returns></returns>
		/// <exception cref="ArgumentNullException"><see cref="ConnectRequest" /> or <see cref="AbortCallback" /> is null.</exception>
		/// <exception cref="FdtInvalidArgument">Is thrown when <see cref="ConnectRequest" /> variables are invalid.</exception>
		/// <exception cref="FdtConnectionAlreadyOpen">Is thrown when connection are already open with the device.</exception>
		/// <exception cref="FdtConnectionFailed">Is thrown when connection can not be set up.</exception>
		/// <exception cref="FdtProtocolNotSupported">Is thrown when the protocol is not supported.</exception>
		/// <exception cref="FdtUnknownDevice">Is thrown when the device identified by the identity object can not be found.</exception>
		/// <exception cref="FdtNonSpecific">Is thrown when FDT fails and it is not described in the specification.</exception>
		/// <exception cref="FdtOperationFailed">Is thrown when the method fails in general.</exception>
		/// <exception cref="FdtOperationCanceled">Is thrown when the method is canceled by the client.</exception>
		IAsyncResult ICommunication.BeginConnect(ConnectRequest request, AbortCallback abortFunc,
			ProgressCallback progressFunc, AsyncCallback callback, object asyncState)
		{
			// Log function
			if (interopLogger != null)
			{
				interopLogger.LogDataType("ICommunication.BeginConnect", request);
			}

			// Each connect gets a fresh FDT1 invoke id. The HART basic/FSK flag is passed through
			// from the base aspects.
			ConnectAsyncResult asyncResult = new ConnectAsyncResult(callback, asyncState, request,
					Fdt1Helper.NewInvokeId(), abortFunc, interopLogger, BaseAspects.HartBasicAndFskInteroperabilityEnabled);

			IFdtTransformerManager fdtTransformerManager = IocContainer.Resolve<IFdtTransformerManager>(true);

			// When preparation fails, the result is returned without queueing. The result is
			// expected to carry the failure itself, so the caller still waits and calls EndConnect
			// as usual.
			if (!asyncResult.PrepareConnectRequest(fdtTransformerManager, Fdt1Communication))
			{
				return asyncResult;
			}

			// Sent on a pool thread so BeginConnect returns before the FDT1 call is made.
			ThreadPool.QueueUserWorkItem(o => this.QueueRequest(asyncResult));

			return asyncResult;

		}


		/// <summary>
		/// Cancels the asynchronous call for opening communications. The EndConnect method shall be called to complete the method.
		/// </summary>
		/// <param name="asyncResult"></param>
		/// <exception cref="FdtCancelFailedException">Is thrown when CancelConnect fails.</exception>
		void ICommunication.CancelConnect(IAsyncResult asyncResult)
		{
			// Connect cancellation is never supported. The client must instead wait for the result
			// and call EndConnect.
			throw new FdtCancelFailedException(ResourceMessages.GetLocalizedText060());
		}

		/// <summary>
		/// Completes a pending connection.
		/// Before this method is called, the client needs to wait for operation to complete by
		/// polling the returned IAsyncResult.AsyncWaitHandle object’s IAsyncResult.IsCompleted.
		/// </summary>
		/// <param name="asyncResult">
		/// Pointer to the pending connection (handle returned from
		/// BeginConnect).
		/// </param>
		/// <returns></returns>
		/// <exception cref="FdtCommunicationError">Is thrown when the communication is lost after connection is made or while connecting.</exception>
		/// <exception cref="FdtConnectionBroken">Is thrown when the communication is lost after connection is made.</exception>
		/// <exception cref="FdtInvalidReference">
		/// Is thrown when the reference is invalid e.g. reference can not be found in FDT
		/// or is not a valid reference.
		/// </exception>
		/// <exception cref="FdtConnectionError">E.g. can not create socket.</exception>
		/// <exception cref="FdtConnectionReset">Is thrown when communication has been lost.</exception>
		/// <exception cref="FdtNoMoreReferencesAvailable">Is thrown when the FDT is not able to allocate more references.</exception>
		/// <exception cref="FdtNonSpecific">Is thrown when FDT fails and it describes certain situation specified in specification.</exception>
		/// <exception cref="FdtOperationFailed">Is thrown when the operation can not be perform.</exception>
		/// <exception cref="FdtUnknownDevice">
		/// Is thrown when the device identified by the device is not reachable or the DTM
		/// devices are not defined
		/// </exception>
		ConnectResponse ICommunication.EndConnect(IAsyncResult asyncResult)
		{
			ConnectAsyncResult connectResult = asyncResult as ConnectAsyncResult;
			if (connectResult == null)
			{
				throw new FdtInvalidReferenceException();
			}
			//throw error from the returned message, if any
			ConnectResponse response = connectResult.WaitForResult();
			
			interopLogger?.LogDataType("ICommunication.EndConnect", response);

			//edit variables
			lock (lockObject)
			{
				// The session becomes visible to communication, disconnect and subscription calls
				// only from here on.
				lstConnRequests.Add(new ClientSession(connectResult));
			}

			return response;

		}


		/// <summary>
		/// Initiates an asynchronous request for communication. 
		/// Return code is FdtStarted if the operation was  successfully started.
		/// The Client has to wait on AsyncWaitHandle before calling EndCommunicationRequest.
		/// </summary>
		/// <param name="request">
		/// A list of service requests that will be sent to the device  as one transaction. 
		/// </param>
		/// <param name="communicationReference">The communication reference, which was returned by the BeginConnect method.</param>
		/// <param name="progressFunc">The function to be called to update the progress indicator.</param>
		/// <param name="callback">The callback.</param>
		/// <param name="asyncState">The asynchronous state.</param>
		/// <returns>The async result.</returns>
		/// <exception cref="FdtInvalidReference">
		/// Is thrown <paramref name="communicationReference" /> is not valid, it has not
		/// been allocated by this FDT instance.
		/// </exception>
		/// <exception cref="FdtInvalidStateException">Is thrown when a new communication request was not sent because there is still a pending communication request waiting for response.</exception>
		/// <exception cref="FdtCommunicationError">
		/// Is thrown when communication failed for some reason due to e.g. timeout in
		/// link, breakage on fieldbus and so on.
		/// </exception>
		/// <exception cref="FdtCommunicationIsNotReady">Is thrown when the communication is not ready due to e.g. init request is not send out.</exception>
		/// <exception cref="FdtConnectionBroken">Is thrown when the communication is lost to the device.</exception>
		/// <exception cref="FdtConnectionIsNotOpen">
		/// Is thrown when connections are not set up by the <see cref="ICommunication.BeginConnect" />
		/// method.
		/// </exception>
		/// <exception cref="FdtConnectionReset">Is thrown when communication has been lost.</exception>
		/// <exception cref="FdtIllegalParameter">Is thrown when some of the elements in the request list shows illegal data.</exception>
		/// <exception cref="FdtInvalidArgument">
		/// Is thrown when a request list is an incorrect because it does not meet the
		/// protocol’s rules e.g. only one segment per batch is allowed if one segment caused
		/// close down of communication, negative commands are not send to field bus and so
		/// on.
		/// </exception>
		/// <exception cref="FdtInvalidReference">
		/// Is thrown when the communicationReference is not a valid reference, e.g. reference
		/// can not be found in FDT.
		/// </exception>
		/// <exception cref="FdtNoMoreReferencesAvailable">Is thrown when the FDT is not able to allocate more references.</exception>
		/// <exception cref="FdtNonSpecific">Is thrown when FDT fails and it describes certain situation specified in specification.</exception>
		/// <exception cref="FdtOperationCanceled">Is thrown when the operation is canceled by the client.</exception>
		/// <exception cref="FdtProtocolNotSupported">Is thrown when the protocol is not supported.</exception>
		/// <exception cref="FdtTimeOutException">Is thrown when the communication time out since the response might not be valid.</exception>
		IAsyncResult ICommunication.BeginCommunicationRequest(FdtList<TransactionRequest> request,
			Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progressFunc,
			AsyncCallback callback, object asyncState)
		{
			// Copied so the lambda in the lock captures a local rather than the parameter.
			Guid argumentGuid = communicationReference;

			try
			{
				if (request == null)
				{
					throw new ArgumentNullException("request");
				}

				lock (lockObject)
				{
					// Find the connection
					ClientSession comConnectInfo = lstConnRequests.FirstOrDefault(session => session.GetCommunicationReference() == argumentGuid);

					// Com-reference found ?
					if (comConnectInfo == null)
					{
						// Unknown references complete the result immediately with the failure
						// instead of throwing. The error then surfaces in EndCommunicationRequest.
						return AsyncResult.FailWithException(callback, asyncState,
							new FdtOperationFailedException("BeginCommunicationRequest: GUID Not Found"));
					}
					else if (comConnectInfo.IsCompleted())
					{
						interopLogger?.LogInfo("BeginCommunicationRequest: FDT1 initiated Disconnect closing");
						return AsyncResult.FailWithException(callback, asyncState,
							new FdtInvalidStateException("BeginCommunicationRequest: FDT1 initiated Disconnect closing"));
					}

					TransactionAsyncResult asyncResult = new TransactionAsyncResult(comConnectInfo,
						request, callback, progressFunc, asyncState, this);

					// Tracked so a disconnect can wait for it or abort it, and removed again in
					// EndCommunicationRequest.
					lstCommunicateRequests.Add(asyncResult);

					// Init comm release
					ThreadPool.QueueUserWorkItem(o => asyncResult.SendItems());

					return asyncResult;
				}
			}
			catch (Exception ex)
			{
				interopLogger?.LogException(ex);
				throw;
			}
		}


		/// <summary>
		/// Cancels the asynchronous communication request.
		/// </summary>
		/// <param name="asyncResult">The asynchronous result.</param>
		/// <exception cref="FdtCancelFailedException">Is thrown when a cancel has fails.</exception>
		void ICommunication.CancelCommunicationRequest(IAsyncResult asyncResult)
		{
			// Transaction cancellation is never supported. Only a disconnect with
			// AbortPendingTransactions ends a running request early.
			throw new FdtCancelFailedException(ResourceMessages.GetLocalizedText059());
		}


		/// <summary>
		/// Complete the pending communication request.
		/// </summary>
		/// <param name="asyncResult">The asynchronous result.</param>
		/// <returns></returns>
		/// <exception cref="FdtInvalidReference">Is thrown when the device is unknown</exception>
		/// <exception cref="FdtNonSpecific">Is thrown when FDT fails and it describes certain situation specified in specification.</exception>
		/// <exception cref="FdtOperationCanceled">Is thrown when the operation is canceled by the client.</exception>
		/// <exception cref="FdtProtocolNotSupported">Is thrown when the protocol is not supported.</exception>
		/// <exception cref="FdtTimeOutException">Is thrown the time out value expires.</exception>
		FdtList<TransactionResponse> ICommunication.EndCommunicationRequest(IAsyncResult asyncResult)
		{
			TransactionAsyncResult comCommunicate = asyncResult as TransactionAsyncResult;

			if (comCommunicate == null)
			{
				throw new FdtInvalidReferenceException(ResourceMessages.GetLocalizedText066());
			}

			try
			{
				// Waits for completion first, then rethrows any error forwarded by the worker
				// thread, before responses are read.
				comCommunicate.AsyncWaitHandle.WaitOne();
				comCommunicate.ThrowForwardedException();

				if (interopLogger != null)
				{
					interopLogger.LogInfo("EndCommunicationRequest:");
					for (int responseIndex = 0; responseIndex < comCommunicate.GetResponses().Count; responseIndex++)
					{
						interopLogger.LogDataType(
							"response[" + responseIndex.ToString(CultureInfo.InvariantCulture),
							comCommunicate.GetResponses()[responseIndex]);
					}
				}

				return comCommunicate.GetResponses();
			}
			catch (Exception ex)
			{
				interopLogger?.LogException(ex);
				throw;
			}
			finally
			{
				lock (lockObject)
				{
					// The request is untracked in every case, so a disconnect no longer waits on a
					// result whose End has already been called.
					lstCommunicateRequests.Remove(comCommunicate);
				}
			}
		}

		#endregion

		#region IMPLEMENTATION OF IDisconnectNotification (close communications to device)

		/// <summary>
		/// Disconnects the specified as dis connect request.
		/// This method disables all services on the communication channel and closes any open communication channels.
		/// The Client has to wait on AsyncWaitHandle before calling EndDisconnect.
		/// </summary>
		/// <param name="request">Pointer to a request to disconnect to the device.</param>
		/// <param name="progressFunc">The progress function.</param>
		/// <param name="callback">The callback.</param>
		/// <param name="asyncState">State of the asynchronous.</param>
		/// <returns></returns>
		/// <exception cref="ArgumentNullException"> <see cref="DisconnectRequest" /> is null.</exception>
		/// <exception cref="FdtInvalidReference">Communication ref was not found in existing collection.</exception>
		/// <exception cref="FdtConnectionCausedError">Is thrown when connection close is caused by an error.</exception>
		/// <exception cref="FdtConnectionUsed">Is thrown when communication is used by other subscriptions or communication requests.</exception>
		/// <exception cref="FdtInvalidArgument">Is thrown with closehardcause is different from -"closed"/none.</exception>
		/// <exception cref="FdtConnectionCausedError">Is thrown when connection close is caused by an error.</exception>
		/// <exception cref="FdtCurrentlyBusy">Is thrown when services running and <see cref="DisconnectRequest.AbortPendingTransactions" /> disabled.</exception>
		/// <exception cref="FdtNonSpecific">Is thrown when FDT fails and it describes certain situation specified in specification.</exception>
		/// <exception cref="FdtOperationFailed">Is thrown when the operation fails for a reason not specified.</exception>
		/// <exception cref="FdtOperationCanceled">Is thrown when the operation is canceled by the client.</exception>
		/// <exception cref="FdtInvalidReference">Communication ref was not found in existing collection.</exception>
		IAsyncResult ICommunication.BeginDisconnect(DisconnectRequest request, ProgressCallback progressFunc,
			AsyncCallback callback, object asyncState)
		{
			if (request == null)
			{
				throw new ArgumentNullException("request");
			}

			try
			{
				lock (lockObject)
				{
					// Find the connection
					ClientSession comConnectInfo = lstConnRequests.FirstOrDefault(session => session.GetCommunicationReference() == request.CommunicationReference);

					// Com-reference found ?
					if (comConnectInfo == null)
					{
						// Unlike the other Begin methods, an unknown reference throws here
						// synchronously instead of returning a failed result.
						throw new ArgumentException("BeginCommunicationRequest: GUID Not Found", "request");
					}

					// Log:
					interopLogger?.LogDataType("[ICommunication.BeginDisconnect]", request);

					// Set it to disconnecting
					comConnectInfo.SetCompleted(true);

					// Init transaction
					DisconnectAsyncResult asyncResult = new DisconnectAsyncResult(request, callback,
						asyncState, Fdt1Helper.NewInvokeId(), comConnectInfo, interopLogger);

					// Init comm release
					ThreadPool.QueueUserWorkItem(
						o => this.QueueDisconnectRequest(asyncResult));

					return asyncResult;
				}
			}
			catch (Exception ex)
			{
				interopLogger?.LogException(ex);
				throw;
			}
		}

		/// <summary>
		/// Communication thread handler for disconnect. Finishes or aborts the pending
		/// communication requests and passes the disconnect on to FDT1.
		/// </summary>
		/// <param name="dasyncResult">The disconnect async result.</param>
		private void QueueDisconnectRequest(DisconnectAsyncResult dasyncResult)
		{
			DisconnectRequest request = dasyncResult.InputData;

			// Cancel all active communications
			try
			{
				// Without AbortPendingTransactions, the disconnect blocks on the pool thread until
				// every transaction of this reference has completed. Otherwise they are completed
				// early.
				if (!request.AbortPendingTransactions)
				{
					// Note: Pending communications are active communication request.
					this.WaitForCommRequestsCompletion(request.CommunicationReference);
				}
				//Abort list that might be pending
				else
				{
					this.AbortPendingCommRequests(request.CommunicationReference);
				} 
			}
			catch (Exception ex)
			{
				interopLogger?.LogException(ex);
				// A failure while waiting or aborting ends the disconnect with an operation-failed
				// error, and FDT1 is never asked to disconnect.
				dasyncResult.ForwardException(new FdtOperationFailedException(ResourceMessages.GetLocalizedText073(), ex));
				return;
			}

			// Add disconnect request to disconnect list
			lock (lockObject)
			{
				// Registered before calling FDT1, so an OnDisconnectResponse arriving during
				// TryDisconnect can already find it.
				lstDisconnectReqInitiated.Add(dasyncResult);
			}

			//Request an immediate receive
			if (!dasyncResult.TryDisconnect(Fdt1Communication))
			{
				// Fdt1 not doing it, we will not get OnDisconnectResponse, remove requester
				lock (lockObject)
				{
					lstDisconnectReqInitiated.Remove(dasyncResult);
				}
			}
		}

		/// <summary>
		/// End the disconnect from a specific communication reference.
		/// </summary>
		/// <param name="asyncResult">The asynchronous result.</param>
		/// <returns></returns>
		/// <exception cref="FdtInvalidReference">Is thrown when the communication reference is invalid.</exception>
		/// <exception cref="FdtConnectionUsed">Is thrown when a communication relation is used by other subscriptions or services.</exception>
		/// <exception cref="FdtConnectionCausedError">Is thrown when connection close is caused by an error.</exception>
		/// <exception cref="FdtCurrentlyBusy">Is thrown when services running and <see cref="DisconnectRequest.AbortPendingTransactions" /> disabled.</exception>
		/// <exception cref="FdtNonSpecific">Is thrown when FDT fails and it describes certain situation specified in specification.</exception>
		/// <exception cref="FdtOperationFailed">Is thrown when the operation fails for a reason not specified.</exception>
		/// <exception cref="FdtOperationCanceled">Is thrown when the operation is canceled by the client.</exception>
		/// <exception cref="FdtInvalidReference">If wrong communication interface was sent. For example first initialization and the terminated with different objects.</exception>
		DisconnectResponse ICommunication.EndDisconnect(IAsyncResult asyncResult)
		{
			try
			{
				DisconnectAsyncResult result = asyncResult as DisconnectAsyncResult;
				if (result == null)
				{
					throw new FdtInvalidReferenceException(ResourceMessages.GetLocalizedText066());
				}

				DisconnectResponse disconnectResponse = result.WaitForResult();
				// A disconnect cancelled by an FDT1 abort reports as aborted, even though
				// WaitForResult returned.
				if (result.IsCancelled())
				{
					throw new FdtConnectionAbortedException(ResourceMessages.GetLocalizedText063());
				}

				return disconnectResponse;
			}
			catch (Exception ex)
			{
				interopLogger?.LogException(ex);
				throw;
			}
		}

		#endregion

        #region IMPLEMENTATION OF ISubscription (subscriptions IOData)

        /// <summary>
		/// Initializes an asynchronous request for data subscription. The return code FdtStarted shall be returned if operation
		/// has successfully started.
		/// </summary>
		/// <param name="request">A pointer to the request to start the process data subscription.</param>
		/// <param name="progressFunc">The function to be called to update the progress indicator.</param>
		/// <param name="abortFunc">The function to be called to forward any possible abort message.</param>
		/// <param name="callback">The callback.</param>
		/// <param name="asyncState" />
		/// <returns></returns>
		/// <exception cref="ArgumentNullException"></exception>
		/// <exception cref="FdtInvalidArgument"></exception>
		/// <exception cref="FdtConnectionIsNotOpen"></exception>
		/// <exception cref="FdtCommunicationIsNotReady"></exception>
		/// <exception cref="FdtProtocolNotSupported"></exception>
		/// <exception cref="FdtCommunicationError"></exception>
		/// <exception cref="FdtIllegalParameter"></exception>
		/// <exception cref="FdtDataSubscriptionActive">Is thrown when the subscription is already running.</exception>
		/// <exception cref="FdtOperationFailed">Is thrown when the method fails in general.</exception>
		/// <exception cref="FdtOperationCanceled">Is thrown when the method is canceled by the client.</exception>

		IAsyncResult ISubscription.BeginSubscriptionInitialization(SubscribeRequest request, ProgressCallback progressFunc,
			SubscriptionCallback abortFunc, AsyncCallback callback, object asyncState)
		{
			// The request is not checked for null until inside the try, so the
			// ArgumentNullException below is logged before it is rethrown.
			SubscribeRequest transRequest = request;

			try
			{

				if (transRequest == null)
				{
					throw new ArgumentNullException("request");
				}


				lock (lockObject)
				{

					// Find the active communication connect
					var comConnectInfo = lstConnRequests.FirstOrDefault(session => session.GetCommunicationReference() == transRequest.CommunicationReference);

					// Check if communication reference was found  
					if (comConnectInfo == null)
					{
						return AsyncResult.FailWithException(callback, asyncState,
							new FdtInvalidDataObjectException("BeginSubscriptionInitialization: GUID not found"));
					}
					else if (comConnectInfo.IsCompleted())
					{
						interopLogger?.LogInfo("BeginCommunicationRequest: FDT1 initiated Disconnect closing");
						return AsyncResult.FailWithException(callback, asyncState,
							new FdtInvalidStateException("BeginCommunicationRequest: FDT1 initiated Disconnect closing"));
					}

					// New instans 
					SubscribeAsyncResult comSubscription = new SubscribeAsyncResult(comConnectInfo, transRequest, callback,
						abortFunc, asyncState, this);

					// Added before the start runs, so the subscription can be found by
					// BeginSubscriptionTermination by its communication reference.
					lstpSubscribes.Add(comSubscription);

					// Start in communication thread queue - next receive loop.. Net Thread
					ThreadPool.QueueUserWorkItem(o => comSubscription.StartRequest());

					return comSubscription;
				}
			}
			catch (Exception ex)
			{
				interopLogger?.LogException(ex);
				throw;
			}
		}

		/// <summary>
		/// Return pending data directly from the I/O image.
		/// I/O image is pushed out at set intervals minimizing requests done on the observed
		/// communication channel.
		/// It is not necessary to call this method after cancelS CancelSubscriptionInitialization
		/// </summary>
		/// <param name="asyncResult">The asynchronous result.</param>
		/// <returns></returns>
		/// <exception cref="FdtNonSpecific"></exception>
		/// <exception cref="FdtOperationFailed">configuration error or not possible to initialize subscription</exception>
		/// <exception cref="FdtOperationCanceled">Is thrown when the operation is canceled by the client.</exception>
		/// <exception cref="FdtInvalidReference">If wrong communication interface was sent. For example first initialization and the terminated with different objects.</exception>
		SubscribeResponse ISubscription.EndSubscriptionInitialization(IAsyncResult asyncResult)
		{
			SubscribeAsyncResult comSubscription = asyncResult as SubscribeAsyncResult;
			if (comSubscription == null)
			{
				throw new FdtInvalidReferenceException(ResourceMessages.GetLocalizedText066());
			}

			// Waits for the start on the pool thread, then rethrows any error it forwarded, before
			// the response is read.
			comSubscription.AsyncWaitHandle.WaitOne();
			comSubscription.ThrowForwardedException();

			if (interopLogger != null)
			{
				interopLogger.LogDataType("EndSubscriptionInitialization", comSubscription.GetResponse());
			}

			return comSubscription.GetResponse();
		}

		/// <summary>
		/// Initializes an asynchronous process data subscription termination. 
		/// </summary>
		/// <param name="request">A pointer to the request to terminate the process data subscription.</param>
		/// <param name="progressFunc">The function to be called to update the progress indicator.</param>
		/// <param name="callback">The callback.</param>
		/// <param name="asyncState" />
		/// <returns></returns>
		/// <exception cref="ArgumentNullException">Is thrown when <see cref="Fdt.Communication.UnsubscribeRequest" /> is null.</exception>
		/// <exception cref="FdtInvalidDataObjectException">Is thrown when the subcribe request is invalid.</exception>
		/// <exception cref="FdtInvalidArgument">Is thrown when the subscribeReference is invalid.</exception>
		/// <exception cref="FdtConnectionIsNotOpen">Is thrown when the communication is not open.</exception>
		/// <exception cref="FdtNonSpecific">Is thrown when FDT fails and it describes certain situation specified in specification.</exception>
		/// <exception cref="FdtOperationFailed">Is thrown when the operation fails for a reason not specified.</exception>
		/// <exception cref="FdtOperationCanceled">Is thrown when the operation is canceled by the client.</exception>
		/// <exception cref="FdtProtocolNotSupported">Is thrown if protocol does not support the service.</exception>
		IAsyncResult ISubscription.BeginSubscriptionTermination(UnsubscribeRequest request, ProgressCallback progressFunc,
			AsyncCallback callback, object asyncState)
		{

			var transRequest = request;

			try
			{

				if (transRequest == null)
				{
					throw new ArgumentNullException("request");
				}

				lock (lockObject)
				{

					// Find the unsubscribe subscription request
					SubscribeAsyncResult comSubscription =
						lstpSubscribes.FirstOrDefault(sub => sub.GetCommunicationReference() == transRequest.CommunicationReference);

					// Check if communication reference was found  
					if (comSubscription == null)
					{
						return AsyncResult.FailWithException(callback, asyncState,
							new FdtInvalidDataObjectException("BeginSubscriptionTermination: GUID not found"));
					}

					// Check if ref is valid
					var comConnectInfo = lstConnRequests.FirstOrDefault(session => session.GetCommunicationReference() == transRequest.CommunicationReference);
					if (comConnectInfo == null)
					{
						return AsyncResult.FailWithException(callback, asyncState,
							new FdtInvalidDataObjectException("BeginSubscriptionInitialization: GUID not found"));
					}
					else if (comConnectInfo.IsCompleted())
					{
						interopLogger?.LogInfo("BeginCommunicationRequest: FDT1 initiated Disconnect closing");
						return AsyncResult.FailWithException(callback, asyncState,
							new FdtInvalidStateException("BeginCommunicationRequest: FDT1 initiated Disconnect closing"));
					}

					// Create . kick off termination
					UnsubscribeAsyncResult terminateSubscribe = new UnsubscribeAsyncResult(comSubscription, transRequest, callback, asyncState, this);

					// Start to unsubscribe
					ThreadPool.QueueUserWorkItem(
						o => terminateSubscribe.BeginUnsubscribe());

					return terminateSubscribe;
				}
			}
			catch (Exception ex)
			{
				interopLogger?.LogException(ex);
				throw;
			}
		}


		/// <summary>
		/// Completes the asynchronous process data termination.
		/// </summary>
		/// <param name="asyncResult">The asynchronous result.</param>
		/// <returns></returns>
		/// <exception cref="FdtInvalidDataObjectException">Is thrown when UnsubscribeResponse is NULL.</exception>
		/// <exception cref="FdtInvalidArgument">Is thrown when the subscribeReference is invalid.</exception>
		/// <exception cref="FdtConnectionIsNotOpen">Is thrown when the communication is not open.</exception>
		/// <exception cref="FdtNonSpecific">Is thrown when FDT fails and it describes certain situation specified in specification.</exception>
		/// <exception cref="FdtOperationFailed">Is thrown when the operation fails for a reason not specified.</exception>
		/// <exception cref="FdtOperationCanceled">Is thrown when the operation is canceled by the client.</exception>
		/// <exception cref="FdtProtocolNotSupported">Is thrown if protocol does not support the service.</exception>
		/// <exception cref="FdtInvalidReference">If wrong communication interface was sent. For example first initialization and the terminated with different objects.</exception>
		UnsubscribeResponse ISubscription.EndSubscriptionTermination(IAsyncResult asyncResult)
		{
			UnsubscribeAsyncResult comSubscribeTerminate = asyncResult as UnsubscribeAsyncResult;

			if (comSubscribeTerminate == null)
			{
				throw new FdtInvalidReferenceException(ResourceMessages.GetLocalizedText066());
			}

            comSubscribeTerminate.AsyncWaitHandle.WaitOne();
            comSubscribeTerminate.ThrowForwardedException();

            if (interopLogger != null)
            {
				interopLogger.LogDataType("SubscribeTerminate", comSubscribeTerminate.GetResponse());
			}

			return comSubscribeTerminate.GetResponse();
		}

        #endregion

        #region FDT1 COMMUNICATION INTERFACES

        /// <summary>
        /// FDT1 abort notification.
        /// </summary>
        /// <param name="data">The communication reference of the aborted connection.</param>
		void IFdtCommunicationEvents.OnAbort(string data)
		{
			interopLogger?.LogInfo("OnAbort");

			// Abort data is expected to be the communication reference as a GUID string. Empty or
			// unparsable data is ignored silently.
			if (string.IsNullOrEmpty(data))
			{
				return;
			}

			Guid guid;
			try
			{
				guid = new Guid(data);
			}
			catch (Exception)
			{
				return;
			}

			// Only valid abort. 
			ClientSession abortedSession;
			lock (lockObject)
			{
				abortedSession = lstConnRequests.FirstOrDefault(session => session.GetCommunicationReference() == guid);
			}
			if (abortedSession != null)
			{
				AbortCallback abortFunc = abortedSession.GetAbortCallback();
				try
				{
					AbortMessage fdt2Abort = abortedSession.GetSchemaTransformer().CreateOnAbortMessage(data);

					// The FDT2 abort callback receives at least one detail entry, and each entry
					// has a non-empty cause and GUI label.
					EnsureAbortMessageHasDetails(fdt2Abort);

					// Cause and label cannot be empty, fill in with description
					foreach (var abortDetails in fdt2Abort.Details)
					{
						if (string.IsNullOrEmpty(abortDetails.Cause))
						{
							abortDetails.Cause = ResourceStrings.GetResourceString(1819198672);
						}

						if (string.IsNullOrEmpty(abortDetails.DtmSystemGuiLabel))
						{
							abortDetails.DtmSystemGuiLabel = ResourceStrings.GetResourceString(1819198668);
						}
					}

					// The caller's abort callback runs inside the try. Exceptions it throws are
					// swallowed so that the cleanup in the finally block always runs.
					abortFunc(fdt2Abort);
				}
				catch
				{
					// A failing abort notification is ignored
				}
				finally
				{
					// Cleanup order: drop the session, finish its transactions, then cancel its
					// disconnects. After this, EndDisconnect reports the disconnect as aborted.
					lock (lockObject)
					{
						lstConnRequests.Remove(abortedSession);
					}
					AbortPendingCommRequests(guid);
					CancelPendingDisconnects(guid);
				}
			}
		}

		/// <summary>
		/// OnConnectResponse notifications.
		/// </summary>
		/// <param name="invokeId">The invoke id</param>
		/// <param name="message">The message.</param>
		void IFdtCommunicationEvents.OnConnectResponse(string invokeId, string message)
		{
			if (string.IsNullOrEmpty(invokeId) || string.IsNullOrEmpty(message))
			{
				interopLogger?.LogInfo("OnConnectResponse: Invalid params");
				return;
			}

			interopLogger?.LogXml("OnConnectResponse", message);

			// Invoke ids from FDT1 are normalized before lookup so they match the stored key
			// format.
			invokeId = Fdt1Helper.StandardizeInvokeId(invokeId);

			// Find the asyncResult
			ConnectAsyncResult connectResult;
			lock (lockObject)
			{
				if (pendingConnectResults.TryGetValue(invokeId, out connectResult))
				{
					// Removed under the lock, so a duplicate response for the same id finds
					// nothing and is only logged.
					pendingConnectResults.Remove(invokeId);
				}
				else
				{
					if (interopLogger != null)
					{
						interopLogger.LogInfo("OnConnectResponse: Cannot find connect: " + invokeId);
					}
				}
			}

			// Processed outside the lock so the connect completion cannot block other callers.
			connectResult?.ProcessConnectResponse(message);
		}
        
		/// <summary>
		/// Called from FDT1 when the disconnect is done.
		/// Closes our part of the communication and forwards the response to the waiting requester.
		/// </summary>
		/// <param name="invokeId">The invoke id.</param>
		/// <param name="message">The message.</param>
		void IFdtCommunicationEvents.OnDisconnectResponse(string invokeId, string message)
		{
			string invokeIdIn = invokeId;
			if (string.IsNullOrEmpty(invokeIdIn) || string.IsNullOrEmpty(message))
			{
				interopLogger?.LogInfo("OnDisconnectResponse: Invalid Params");
				return;
			}
			interopLogger?.LogXml("OnDisconnectResponse", message);

			invokeIdIn = Fdt1Helper.StandardizeInvokeId(invokeIdIn);
			
			// Find the asyncResult
			DisconnectAsyncResult disconnectResult;
			lock (lockObject)
			{
				// Matched by session id against the standardized invoke id. A response with no
				// matching requester is logged and dropped.
				disconnectResult = lstDisconnectReqInitiated.FirstOrDefault(request => request.GetSessionId() == invokeIdIn);

				if (disconnectResult != null)
				{
					// Success .. Close our part of the communication
					lstDisconnectReqInitiated.Remove(disconnectResult);
					// The session ends only once FDT1 confirms the disconnect. Until then it stays
					// listed but marked as closing.
					lstConnRequests.Remove(disconnectResult.GetConnectionContext());
				}
				else
				{
					if (interopLogger != null)
					{
						interopLogger.LogInfo("IFdtCommunication.OnDisconnectResponse().ECName: Requester not found " + invokeIdIn);
					}
				}
			}

			// Forward to waiting thread
			disconnectResult?.HandleResponse(message);
		}

		/// <summary>
		/// FDT1 callback intercept...
		/// </summary>
		/// <param name="invokeId">The invoke id.</param>
		/// <param name="message"></param>
		void IFdtCommunicationEvents.OnTransactionResponse(string invokeId, string message)
		{
			string invokeIdIn = invokeId;
			// An empty message is not rejected here. Only the invoke id is required, and the
			// message is passed on as received.
			if (string.IsNullOrEmpty(invokeIdIn))
			{
				interopLogger?.LogInfo("IFdtCommunication.OnTransactionResponse().InvalidInvokeId = [" + Messages.GetMessage3());
				this.WriteLogEvent(LogEventTypeEnum.Warning, Messages.GetMessage3());
				return;
			}
			interopLogger?.LogXml("IFdtCommunication.OnTransactionResponse().DoQueue: ", message);

			invokeIdIn = Fdt1Helper.StandardizeInvokeId(invokeIdIn);
			
			// Get correct transaction
			AsyncOperationBase operation;
			lock (lockObject)
			{
				// The operation stays registered after the lookup. Removing it is left to
				// IChannelHost.Unregister.
				operation = lstManual_Transactions.FirstOrDefault(tran => tran.GetInvokeId() == invokeIdIn);
			}
			
			if (operation == null)
			{
				// Error no awaiting requester
				interopLogger?.LogInfo("IFdtCommunication.OnTransactionResponse().InvalidInvokeId = [" + Messages.GetMessage4());
				string localizedString = String.Format(Messages.GetMessage4(), invokeIdIn);
				this.WriteLogEvent(LogEventTypeEnum.Warning, localizedString);
				return;
			}
			
			//Forward response
			operation.HandleResponse(message);
		}

		#endregion

		#region CHANNEL HOST AND CONTEXT BINDER

		/// <summary>
		/// Registers a transaction and passes it on to FDT1.
		/// </summary>
		/// <param name="operation">The transaction.</param>
		void IChannelHost.Register(AsyncOperationBase operation)
		{
			lock (lockObject)
			{
				// Added to the list before FDT1 is called, so a response that arrives
				// synchronously during TransactionRequest can already be matched.
				lstManual_Transactions.Add(operation);
			}

			AddManualTrans(operation);
		}

		/// <summary>
		/// Replaces a registered transaction by another one.
		/// </summary>
		/// <param name="oldOperation">The transaction to remove.</param>
		/// <param name="newOperation">The transaction to add.</param>
		void IChannelHost.Exchange(AsyncOperationBase oldOperation, AsyncOperationBase newOperation)
		{
			lock (lockObject)
			{
				// Swapped under one lock, so no response lookup sees neither or both of the two
				// operations.
				lstManual_Transactions.Remove(oldOperation);
				lstManual_Transactions.Add(newOperation);
			}
		}

		/// <summary>
		/// Removes a registered transaction.
		/// </summary>
		/// <param name="operation">The transaction.</param>
		void IChannelHost.Unregister(AsyncOperationBase operation)
		{
			try
			{
				lock (lockObject)
				{
					lstManual_Transactions.Remove(operation);
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Adds a subscription.
		/// </summary>
		/// <param name="subscription">The subscription.</param>
		void IContextBinder.Attach(SubscribeAsyncResult subscription)
		{
			lock (lockObject)
			{
				lstpSubscribes.Add(subscription);
			}
		}

		/// <summary>
		/// Removes a subscription.
		/// </summary>
		/// <param name="subscription">The subscription.</param>
		void IContextBinder.Detach(SubscribeAsyncResult subscription)
		{
			lock (lockObject)
			{
				try
				{
					lstpSubscribes.Remove(subscription);
				}
				catch (Exception)
				{
				}
			}
		}

		#endregion

		#region GENERAL COMMUNICATOR METHODS

		/// <summary>
		/// Makes sure the abort message holds at least one detail entry.
		/// </summary>
		/// <param name="abortMessage">The abort message.</param>
		private void EnsureAbortMessageHasDetails(AbortMessage abortMessage)
		{
			if (abortMessage.Details == null)
			{
				abortMessage.Details = new FdtList<AbortDetails>();
			}

			// A detail entry with a fallback cause is added when FDT1 supplied none. The DTM label
			// is used, or a fallback text when the label is empty.
			if (abortMessage.Details.Count == 0)
			{
				string label = CommChannelContainer.DtmSystemGuiLabel;
				if (string.IsNullOrEmpty(label))
				{
					label = ResourceStrings.GetResourceString(1819199773);
				}

				AbortDetails details = new AbortDetails(ResourceStrings.GetResourceString(1819199869), label);
				abortMessage.Details.Add(details);
			}
		}

		/// <summary>
		/// Cancels the pending disconnects of a communication reference.
		/// </summary>
		/// <param name="guid">The communication GUID.</param>
		private void CancelPendingDisconnects(Guid guid)
		{
			// ToList takes a snapshot, because entries are removed from the list during the loop.
			// The waiting requesters are cancelled outside the lock, as their callbacks run then.
			List<DisconnectAsyncResult> disconnects;
			lock (lockObject)
			{
				disconnects = lstDisconnectReqInitiated.Where(d => d.GetCommunicationReference() == guid).ToList();
				lstDisconnectReqInitiated.RemoveAll(disconnects.Contains);
			}
			foreach (var disconnect in disconnects)
			{
				disconnect.Cancel();
			}
		}

		/// <summary>
		/// Stores the connect request and passes it on to FDT1.
		/// </summary>
		/// <param name="asyncResult">The connect request.</param>
		private void QueueRequest(ConnectAsyncResult asyncResult)
		{
			lock (lockObject)
			{
				// Stored before sending, so an OnConnectResponse arriving during
				// SendConnectRequest can already find it.
				pendingConnectResults[asyncResult.GetDeviceAddress()] = asyncResult;
			}

			// When FDT1 refuses the request, no response will come, so the entry is removed to
			// keep the dictionary from growing.
			if (!asyncResult.SendConnectRequest(Fdt1Communication, this))
			{
				// Fdt1 not doing it, we will not get OnConnectResponse, remove requester
				lock (lockObject)
				{
					pendingConnectResults.Remove(asyncResult.GetDeviceAddress());
				}
			}
		}

		/// <summary>
		/// Retrieves and pushes the manual transaction to the underlaying layer.
		/// </summary>
		/// <param name="operation">The transaction.</param>
		private void AddManualTrans(AsyncOperationBase operation)
		{
			string requestXml;
			try
			{
				// If building the request XML fails, the operation is failed directly and FDT1 is
				// never called.
				requestXml =
					operation.GetRequestXml();
			}
			catch (Exception ex)
			{
				if (interopLogger != null)
				{
					interopLogger.LogException(ex);
				}
				operation.HandleException(
					new
						FdtOperationFailedException(
						ResourceMessages.GetLocalizedText074(), ex
						)
					);
				return;
			}

			bool transactionRequestSucceed;
			try
			{
				if (interopLogger != null)
				{
					interopLogger.LogXml("before FDT1 call:", requestXml);
				}

				// Implicit sync call, 
				transactionRequestSucceed =
					Fdt1Communication.TransactionRequest(
						operation.GetInvokeId(),
						requestXml);

				if (transactionRequestSucceed)
				{
					return;
				}

                interopLogger?.LogInfo("TransactionRequest: fail");

                operation.HandleException(new
						FdtOperationFailedException(
						ResourceMessages.GetLocalizedText046()
						)
					);
			}
			catch (Exception ex)
			{
				if (interopLogger != null)
				{
					interopLogger.LogException(ex);
				}

				String failureMessage = String.Format(CultureInfo.InvariantCulture,
						ResourceMessages.GetLocalizedText045(), ex.Message);

				operation.HandleException(
					new FdtOperationFailedException(failureMessage)   //Adds exception from interface functions
				);

			}

        }

        /// <summary>
        /// Aborts the pending communication requests. Called upon abort event coming from FDT1, 
        /// or if abort pending communication is requested from FDT2 on disconnect.
        /// </summary>
        /// <param name="guid">The communication GUID.</param>
        private void AbortPendingCommRequests(Guid guid)
		{
			// CompleteItems ends each matching request early. The snapshot keeps the loop valid if
			// completion removes entries.
			List<TransactionAsyncResult> commRequests;
			lock (lockObject)
			{
				commRequests = lstCommunicateRequests.Where(i => (i.GetSessionGuid() == guid)).ToList();
			}
			foreach (var commRequest in commRequests)
			{
				commRequest.CompleteItems();
			}
		}

        /// <summary>
        /// Waits until all communication requests of the communication reference are completed.
        /// </summary>
        /// <param name="guid">The communication GUID.</param>
        private void WaitForCommRequestsCompletion(Guid guid)
        {
            // Wait for all comm request closed
            List<WaitHandle> waitHandles = new List<WaitHandle>();
            // Enumerated under the lock while the disconnect runs on a pool thread.
            lock (lockObject)
            {
                foreach (var commRequest in lstCommunicateRequests.Where(i => (i.GetSessionGuid() == guid)))
                {
                    waitHandles.Add(commRequest.AsyncWaitHandle);
                }
            }

            // Wait the task
            if (waitHandles.Count > 0)
            {
                // WaitAll without a timeout blocks the disconnect until every transaction of this
                // reference ends. WaitAll accepts at most 64 handles, and an empty array is
                // skipped.
                WaitHandle.WaitAll(waitHandles.ToArray());
            }
        }

        #endregion

    }

    #endregion
