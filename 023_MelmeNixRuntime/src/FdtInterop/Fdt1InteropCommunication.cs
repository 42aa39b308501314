/*
 * Bridges an FDT 1 child DTM, which talks in XML strings, onto the FDT 2 communication channel
 * held by a CommChannelContainer. Each incoming connect, disconnect, transaction or abort call is
 * checked and then converted by a protocol-specific schema transformer. The resulting FDT 2
 * request is started on a thread-pool thread with a Begin* call, so the child gets its bool answer
 * at once. The matching callback ends the operation and turns the FDT 2 response, or an error
 * document when there is none, back into XML. It then hands that XML to the Fdt1Connection that
 * holds the child's callback. The shared state is a lock-guarded list of connections:
 * ConnectRequest adds entries, later calls find them by invoke id or communication reference, and
 * disconnect and abort paths remove them.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Xml;
using Fdt;
using Fdt.Communication;
using Fdt.Exceptions;
using Fdt.Transformers;
using Ralronex.Fdt100;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using FdtCommunicationChannel = Fdt.Communication.ICommunication;

// ReSharper disable AccessToDisposedClosure

namespace MelmeNix.Runtime.FdtInterop
{
	/// <summary>
	///   The implementation of the FDT 1.0 interface when travelling up.
	/// </summary>
	internal class Fdt1InteropCommunication : BaseAspects, IFdtCommunication
	{
		#region Constructors

		/// <summary>
		/// Rejects a null container, a container without a native FDT 2 channel, and a null
		/// protocol list. childSystemTag is not checked; it is passed unchanged into every outgoing
		/// ConnectRequest.
		/// </summary>
		[SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "bool",
			Justification = "Using bool to have consistent parameter names.")]
		public Fdt1InteropCommunication(BaseAspects baseAspects, CommChannelContainer commChannelContainer,
			string childSystemTag, IEnumerable<BusCategory> activeProtocols) : base(baseAspects)
		{
			if (commChannelContainer == null)
			{
				throw new ArgumentNullException("commChannelContainer");
			}

			if (!commChannelContainer.SupportsNativeFdt2Channel)
			{
				throw new ArgumentException(Resources.RuntimeFrameResources.ArgumentExceptionCommChannelContainerNotFdt2Channel,
					"commChannelContainer");
			}

			if (activeProtocols == null)
			{
				throw new ArgumentNullException("activeProtocols");
			}

			_commChannelContainer = commChannelContainer;
			_childSystemTag = childSystemTag;
			// Abort, DisconnectRequest and TransactionRequest call First() on this sequence, so an
			// empty sequence makes those calls throw; each of them catches the exception, logs it
			// and gives up.
			_activeProtocols = activeProtocols;
			_connections = new List<Fdt1Connection>();
			// TryCreate may yield null, which is why every log call in the class first checks
			// _interopLogger.
			_interopLogger = InteropLogger.TryCreate(this);
		}

		#endregion

		#region IFdtCommunication Members

		/// <summary>
		///   The FDT 1 abort function
		/// </summary>
		/// <param name="fieldbusFrame">
		///   A xml string.  Corresponding FDT 2 consturct: AbortMessage
		/// </param>
		void IFdtCommunication.Abort(string fieldbusFrame)
		{
			if (_interopLogger != null)
			{
				_interopLogger.LogInfo("*** Enter IFdtCommunication.Abort");
				_interopLogger.LogXml("-> Incoming abort xml from FDT1 child DTM", fieldbusFrame);
			}

			try
			{
				// The transformer comes from the first active protocol, not from the connection
				// being aborted, because the connection is only found after the frame has been
				// parsed into a DisconnectRequest.
				var transformer = GetTransformer(_activeProtocols.First().ProtocolId);
				var disconnectRequest = transformer.CreateDisconnectRequestFromXml(fieldbusFrame);

				// remove the connection from our list and disconnect it.
				lock (_connections)
				{
					Fdt1Connection connection;
					try
					{
						// If matching throws, the method logs and returns from inside the lock, so
						// no FDT 2 disconnect is queued for this abort.
						connection = _connections.FirstOrDefault(it => it.IsMatch(disconnectRequest.CommunicationReference));
					}
					catch (Exception e)
					{
						if (_interopLogger != null)
						{
							_interopLogger.LogException(e);
						}

						return;
					}
					if (connection != null)
					{
						try
						{
							// Release and removal are separate steps: a failing ReleaseConnection
							// is logged, but the entry is still removed so later lookups cannot
							// find it.
							connection.ReleaseConnection();
						}
						catch (Exception e)
						{
							if (_interopLogger != null)
							{
								_interopLogger.LogException(e);
							}
						}
						_connections.Remove(connection);
					}
				}

				// The FDT 2 disconnect is queued even when no local connection matched. It carries
				// an InvocationInfo with an empty invoke id, because an abort has no FDT 1
				// invocation to answer.
				ThreadPool.QueueUserWorkItem(
					state =>
						{
							try
							{
								FdtCommunicationChannel commChannel = _commChannelContainer.Fdt2CommunicationChannel;
								commChannel.BeginDisconnect(disconnectRequest, DisconnectFromAbortProgress,
									DisconnectFromAbortCallback,
									new InvocationInfo(string.Empty, disconnectRequest.CommunicationReference));
							}
							catch (Exception e)
							{
								if (_interopLogger != null)
								{
									_interopLogger.LogException(e);
								}
							}
						});
			}
			catch (Exception e)
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogException(e);
				}
			}
			finally
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("*** Leave IFdtCommunication.Abort");
				}
			}
		}

		/// <summary>
		/// Completes a disconnect started by Abort. The local connection was already released and
		/// removed there, so this method only checks the async state type and calls EndDisconnect,
		/// discarding the response without notifying the child.
		/// </summary>
		private void DisconnectFromAbortCallback(IAsyncResult asyncResult)
		{
			if (_interopLogger != null)
			{
				_interopLogger.LogInfo("*** Enter DisconnectFromAbortCallback");
			}

			try
			{
				var transactionInfo = asyncResult.AsyncState as InvocationInfo;

				if (transactionInfo == null)
				{
					throw new FdtInvalidReferenceException
						(Resources.RuntimeFrameResources.FdtInvalidReferenceExceptionInvalidAsyncResultForExcpectedAsyncState);
				}

				var commChannel = _commChannelContainer.Fdt2CommunicationChannel;
				commChannel.EndDisconnect(asyncResult);
			}
			catch (Exception e)
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogException(e);
				}
			}
			finally
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("*** Leave DisconnectFromAbortCallback");
				}
			}
		}

		private void DisconnectFromAbortProgress(ProgressInfo progressinfo, object asyncstate)
		{
			// We do absolutely nothing here, since we don't care about progress codes
			// Reason for this function, is, that it is NOT allowed to pass null here
		}


		/// <summary>
		///   FDT 1 entry method for sending a telgram as a request to the device.
		/// </summary>
		/// <param name = "callBack">
		///   The callBack.
		/// </param>
		/// <param name = "invokeId">
		///   The invokeId.
		/// </param>
		/// <param name = "protocolId">
		///   The protocolId.
		/// </param>
		/// <param name = "fieldbusFrame">
		///   XML request string.
		///   Corresponding Fdt2construcs: ConnectRequest
		/// </param>
		/// <returns>
		///   true, if we succeeded.
		/// </returns>
		bool IFdtCommunication.ConnectRequest(IFdtCommunicationEvents callBack, string invokeId, string protocolId,
			string fieldbusFrame)
		{
			if (_interopLogger != null)
			{
				_interopLogger.LogInfo("*** Enter IFdtCommunication.ConnectRequest");
			}

			try
			{
				// Bad arguments are reported to the FDT 1 caller as a false return rather than an
				// exception.
				if (callBack == null)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogInfo("Error: callBack == null");
					}

					return false;
				}

				if (string.IsNullOrEmpty(invokeId))
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogInfo("Error: string.IsNullOrEmpty(invokeId)");
					}

					return false;
				}

				if (string.IsNullOrEmpty(fieldbusFrame))
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogInfo("Error: string.IsNullOrEmpty(fieldbusFrame)");
					}

					return false;
				}

				Guid protocolGuid;
				try
				{
					// The protocol id arrives as a string; if it cannot be converted to a Guid,
					// the call fails with false before any connection is created.
					protocolGuid = GuidConverter.StringToGuid(protocolId);
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					return false;
				}

				if (_interopLogger != null)
				{
					_interopLogger.LogXml("-> Incoming ConnectRequest from FDT1 child", fieldbusFrame);
				}

				// Generate somewhat proper Fdt2 XML and send the request down the pipeline (to the main dtm)
				var connection = CreateConnection(callBack, invokeId, protocolGuid);
				// The connection is registered before the request is queued. ConnectCallback looks
				// it up by invokeId, so the entry must already exist when the FDT 2 answer comes
				// back.
				lock (_connections)
				{
					_connections.Add(connection);
				}

				try
				{
					var transformer = GetTransformer(protocolGuid);
					// The outgoing request carries the child system tag and the ids of all active
					// protocols, not just the one named in this call.
					var connectRequest = transformer.CreateConnectRequestFromXml(fieldbusFrame,
						string.Empty,
						_childSystemTag,
						_activeProtocols.Select(p => p.ProtocolId).ToList());

					if (_interopLogger != null)
					{
						_interopLogger.LogDataType("<- Transformed ConnectRequest going out to FDT2 parent", connectRequest);
					}

					// Returning true only means the connect was queued. The result reaches the
					// child later through ConnectCallback, which receives invokeId back as the
					// bare async state string.
					ThreadPool.QueueUserWorkItem(
						state =>
						{
							try
							{
								var commChannel = _commChannelContainer.Fdt2CommunicationChannel;
								commChannel.BeginConnect(connectRequest, ConnectAbort, ConnectProgress, ConnectCallback, invokeId);
							}
							catch (Exception e)
							{
								if (_interopLogger != null)
								{
									_interopLogger.LogException(e);
								}
							}
						});
					return true;
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					return false;
				}
			}
			finally
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("*** Leave IFdtCommunication.ConnectRequest");
				}
			}
		}

		/// <summary>
		/// FF H1 connections get the Fdt1FFConnection subtype. TransactionRequest and
		/// CommunicationCallback test for that type to rework FF request and response frames; every
		/// other protocol uses the plain class.
		/// </summary>
		private static Fdt1Connection CreateConnection(IFdtCommunicationEvents callBack, string invokeId, Guid protocolGuid)
		{
			if (protocolGuid == FFOperations.FFH1ProtocolId)
			{
				return new Fdt1FFConnection(callBack, invokeId, protocolGuid);
			}

			return new Fdt1Connection(callBack, invokeId, protocolGuid);
		}

		[SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "bool",
			Justification = "Using bool to have consistent parameter names.")]
		bool IFdtCommunication.DisconnectRequest(string invokeId, string fieldbusFrame)
		{
			if (_interopLogger != null)
			{
				_interopLogger.LogInfo("*** Enter IFdtCommunication.DisconnectRequest");
			}

			try
			{
				// Same early checks as ConnectRequest: a missing invoke id or frame returns false
				// and nothing is sent.
				if (string.IsNullOrEmpty(invokeId))
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogInfo("error: string.IsNullOrEmpty(invokeId)");
					}

					return false;
				}

				if (string.IsNullOrEmpty(fieldbusFrame))
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogInfo("error: string.IsNullOrEmpty(fieldbusFrame)");
					}

					return false;
				}

				if (_interopLogger != null)
				{
					_interopLogger.LogXml("-> Incoming DisconnectRequest from FDT1 child", fieldbusFrame);
				}

				try
				{
					// As in Abort, the first active protocol's transformer parses the frame,
					// because the target connection is not looked up here.
					var transformer = GetTransformer(_activeProtocols.First().ProtocolId);

					// Generate somewhat proper Fdt2 XML and send the request down the pipeline (to the main dtm)
					var disconnectRequest = transformer.CreateDisconnectRequestFromXml(fieldbusFrame);

					if (_interopLogger != null)
					{
						_interopLogger.LogDataType("<- Transformed DisconnectRequest going out to FDT2 parent", disconnectRequest);
					}

					// The InvocationInfo carries both values DisconnectCallback needs: the
					// communication reference to find the connection, and the invoke id to answer
					// the child.
					ThreadPool.QueueUserWorkItem(
						state =>
						{
							try
							{
								var commChannel = _commChannelContainer.Fdt2CommunicationChannel;
								commChannel.BeginDisconnect(disconnectRequest, DisconnectProgress, DisconnectCallback,
									new InvocationInfo(invokeId, disconnectRequest.CommunicationReference));
							}
							catch (Exception e)
							{
								if (_interopLogger != null)
								{
									_interopLogger.LogException(e);
								}
							}
						});
					return true;
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					return false;
				}
			}
			finally
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("*** Leave IFdtCommunication.DisconnectRequest");
				}
			}
		}

		/// <summary>
		///   FDT 1 entry method for sending a telgram as a request to the device.
		/// </summary>
		/// <param name = "invokeId">
		///   The invokeId.
		/// </param>
		/// <param name = "fieldbusFrame">
		///   The fieldbusFrame.
		/// </param>
		/// <returns>
		///   true, if we succeeded.
		/// </returns>
		[SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "bool",
			Justification = "Using bool to have consistent parameter names.")]
		bool IFdtCommunication.TransactionRequest(string invokeId, string fieldbusFrame)
		{
			if (_interopLogger != null)
			{
				_interopLogger.LogInfo("*** Enter IFdtCommunication.TransactionRequest");
			}

			try
			{
				if (string.IsNullOrEmpty(invokeId))
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogInfo("error: string.IsNullOrEmpty(invokeId)");
					}

					return false;
				}

				if (string.IsNullOrEmpty(fieldbusFrame))
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogInfo("error: string.IsNullOrEmpty(fieldbusFrame)");
					}

					return false;
				}

				if (_interopLogger != null)
				{
					_interopLogger.LogXml("-> Incoming TransactionRequest from FDT1 child", fieldbusFrame);
				}

				// Extract communication reference from the xml request.
				var communicationReference = GetCommunicationReferenceFromXml(fieldbusFrame);

				// The communication reference was taken from the raw XML above. If the frame has
				// none, it is a fresh Guid that no registered connection will match.
				TransactionRequest transactionRequest;
				try
				{
					// Generate somewhat proper Fdt2 XML and send the request down the pipeline (to the main dtm)
					var transformer = GetTransformer(_activeProtocols.First().ProtocolId);
					transactionRequest = transformer.CreateTransactionRequestFromXml(fieldbusFrame);

					Fdt1FFConnection ffConnection;
					lock (_connections)
					{
						// Only an FF connection is kept here; a match of the plain type becomes
						// null through the as-cast and the request is sent unchanged.
						ffConnection = _connections.FirstOrDefault(it => it.IsMatch(communicationReference)) as Fdt1FFConnection;
					}

					if (ffConnection != null)
					{
						// The FF connection may rewrite the transaction request and, through the
						// out parameter, replace the communication reference that is sent down and
						// later used to find this connection again.
						transactionRequest = ffConnection.ProcessRequest(fieldbusFrame, transactionRequest, out communicationReference);
					}
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					return false;
				}

				if (_interopLogger != null)
				{
					_interopLogger.LogDataType("<- Transformed TransactionRequest going out to FDT2 parent, communicationReference = " +
						communicationReference.ToString("D", CultureInfo.InvariantCulture), transactionRequest);
				}

				try
				{
					// The single request is wrapped in a one-element list. The same reference is
					// passed to the channel and stored in the InvocationInfo, so
					// CommunicationCallback matches the connection with the value actually sent.
					ThreadPool.QueueUserWorkItem(state =>
						{
							try
							{
								var commChannel = _commChannelContainer.Fdt2CommunicationChannel;
								commChannel.BeginCommunicationRequest(new FdtList<TransactionRequest>(transactionRequest),
									communicationReference, CommunicationProgress, CommunicationCallback,
									new InvocationInfo(invokeId, communicationReference));
							}
							catch (Exception e)
							{
								if (_interopLogger != null)
								{
									_interopLogger.LogException(e);
								}
							}
						});
					return true;
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					return false;
				}
			}
			finally
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("*** Leave IFdtCommunication.TransactionRequest");
				}
			}
		}

		/// <summary>
		///   FDT 1 call for discovering the supported protocols of the  DTM.
		/// </summary>
		/// <returns>
		///   xml string containing the supported protocls.
		///   Late Bound object: BusCategories document
		/// </returns>
		[SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods",
			Justification = "string is passed to an xml text writer function.")]
		string IFdtCommunication.GetSupportedProtocols()
		{
			// Builds the FDT 1 BusCategories document by hand from the container's protocols. For
			// example, one protocol gives an FDT root with one fdt:BusCategories element holding
			// one fdt:BusCategory with busCategory and busCategoryName attributes. That
			// BusCategory contains a single fdt:CommunicationTypeEntry with
			// communicationType="supported".
			var protocols = GetSupportedProtocols();

			var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
			var xmlTextWriter = new XmlTextWriter(stringWriter) { Formatting = Formatting.Indented };
			// The XML declaration is written as raw text so it appears exactly as given at the top
			// of the output.
			xmlTextWriter.WriteRaw("<?xml version=\"1.0\"?>");
			xmlTextWriter.WriteStartElement("FDT");
			// These two attributes declare the default namespace and the fdt prefix on the FDT
			// root element.
			xmlTextWriter.WriteAttributeString("xmlns", null, null, "x-schema:DTMProtocolsSchema.xml");
			xmlTextWriter.WriteAttributeString("xmlns", "fdt", null, "x-schema:FDTDataTypesSchema.xml");
			xmlTextWriter.WriteStartElement("fdt:BusCategories");

			foreach (var protocol in protocols)
			{
				xmlTextWriter.WriteStartElement("fdt:BusCategory");
				xmlTextWriter.WriteAttributeString("busCategory", GuidConverter.GuidToString(protocol.ProtocolId));
				xmlTextWriter.WriteAttributeString("busCategoryName", protocol.ProtocolName);
				xmlTextWriter.WriteStartElement("fdt:CommunicationTypeEntry");
				xmlTextWriter.WriteAttributeString("communicationType", "supported");
				xmlTextWriter.WriteEndElement();
				xmlTextWriter.WriteEndElement();
			}

			// Only BusCategories is ended explicitly. Close completes the still-open FDT element
			// before the accumulated text is read from the StringWriter.
			xmlTextWriter.WriteEndElement();
			xmlTextWriter.Close();
			return stringWriter.ToString();
		}

		/// <summary>
		/// Sequences are not supported by this bridge: this method and the two that follow always
		/// return false, so the child sees each sequence call as failed.
		/// </summary>
		[SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "bool",
			Justification = "Using bool to have consistent parameter names.")]
		[SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "Must conform to legacy interface, which can't have static members.")]
		bool IFdtCommunication.SequenceBegin(string fieldbusFrame)
		{
			// Intentionally left blank
			return false;
		}

		[SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "bool",
			Justification = "Using bool to have consistent parameter names.")]
		[SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "Must conform to legacy interface, which can't have static members.")]
		bool IFdtCommunication.SequenceStart(string fieldbusFrame)
		{
			// Intentionally left blank
			return false;
		}

		[SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "bool",
			Justification = "Using bool to have consistent parameter names.")]
		[SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic",
			Justification = "Must conform to legacy interface, which can't have static members.")]
		bool IFdtCommunication.SequenceEnd(string fieldbusFrame)
		{
			return false;
		}

		#endregion

		#region utility

		/// <summary>
		///   Extracts the communcation reference from the (XML) fieldbus frame passed to TransactionRequest as a parameter.  
		///   If a communcation reference is not found in the string, this function simply
		///   returns a new Guid. Will return a new Guid if the string is empty.
		/// </summary>
		/// <param name = "fieldbusFrame">
		///   the xml request string
		/// </param>
		/// <returns>
		///   Guid either the one found in fieldbusFrame(if any) or a new one.
		/// </returns>
		private static Guid GetCommunicationReferenceFromXml(string fieldbusFrame)
		{
			// The pattern captures, non-greedily, the text between the quotes after the first
			// communicationReference= in the frame, accepting either double or single quotes. For
			// example, communicationReference='abc' captures abc.
			var match = Regex.Match(fieldbusFrame, "communicationReference=[\"'](.+?)[\"']");
			// An empty match value means the attribute was not found at all, so a new random Guid
			// is returned.
			if (match.Value.Length == 0)
			{
				// Cannot find a communication reference in the passed in string.
				return Guid.NewGuid();
			}

			// The captured text must be in a format the Guid constructor accepts; otherwise it
			// throws (abc from the example would), and the exception reaches TransactionRequest's
			// caller.
			return new Guid(match.Groups[1].Value);
		}

		/// <summary>
		/// Copies the container's current protocol sequence into an array, so GetSupportedProtocols
		/// writes from a fixed snapshot.
		/// </summary>
		private BusCategory[] GetSupportedProtocols()
		{
			var protocols = _commChannelContainer.SupportedProtocols;
			var protocolList = protocols.ToList();

			return protocolList.ToArray();
		}

		/// <summary>
		/// Completes an FDT 2 connect and answers the FDT 1 child through the connection registered
		/// by ConnectRequest under the same invoke id.
		/// </summary>
		private void ConnectCallback(IAsyncResult asyncResult)
		{
			if (_interopLogger != null)
			{
				_interopLogger.LogInfo("*** Enter ConnectCallback");
			}

			try
			{
				string fieldbusFrame = string.Empty;
				Fdt1Connection connection = null;
				ConnectResponse connectResponse = null;
				var communicationReference = Guid.Empty;

				FdtCommunicationSchemaTransformer transformer;
				try
				{
					var invokeId = (string)asyncResult.AsyncState;
					lock (_connections)
					{
						// No match leaves connection null; reading its ProtocolId then throws, and
						// the catch logs and returns, so the child gets no connect response.
						connection = _connections.FirstOrDefault(it => it.InvokeId == invokeId);
					}
					transformer = GetTransformer(connection.ProtocolId);
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					return;
				}

				try
				{
					var commChannel = _commChannelContainer.Fdt2CommunicationChannel;
					// If EndConnect throws, connectResponse stays null and the reference stays
					// Guid.Empty. The code below then sends an error document instead of a
					// response.
					connectResponse = commChannel.EndConnect(asyncResult);

					if (connectResponse != null)
					{
						communicationReference = connectResponse.CommunicationReference;
					}
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}
				}

				try
				{
					if (connectResponse != null)
					{
						fieldbusFrame = TransformerXmlHelper.ProcessXml(transformer.CreateConnectResponseXml(connectResponse));
					}
					else
					{
						// With no response, the error document is built from the DTM's system GUI
						// label.
						fieldbusFrame = TransformerXmlHelper.ProcessXml(transformer.CreateCommunicationErrorXmlForResponses(_commChannelContainer.DtmSystemGuiLabel));
					}
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					// If turning a real response into XML fails, the error document is built from
					// the DTM id instead of the GUI label.
					fieldbusFrame = TransformerXmlHelper.ProcessXml(transformer.CreateCommunicationErrorXmlForResponses(_commChannelContainer.DtmId));
				}

				if (_interopLogger != null)
				{
					_interopLogger.LogDataType("-> ConnectResponse from FDT2 parent", connectResponse);
					_interopLogger.LogXml("<- Connect Response xml going to FDT1 child", fieldbusFrame);
				}

				// Forwards connection to FDT1 DTM
				try
				{
					// The connection always receives a frame here: either the transformed response
					// with its reference, or an error document with Guid.Empty.
					connection.ConnectResponse(fieldbusFrame, communicationReference);
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}
				}
			}
			finally
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("*** Leave ConnectCallback");
				}
			}
		}

		/// <summary>
		/// Handles an abort raised by the FDT 2 side for a connection started by ConnectRequest.
		/// The connection is found by communication reference, told about the abort in FDT 1 string
		/// form, and then removed from the list.
		/// </summary>
		private void ConnectAbort(AbortMessage abortmessage)
		{
			if (_interopLogger != null)
			{
				_interopLogger.LogInfo("*** Enter ConnectCallback");
			}

			try
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogDataType("FDT2 AbortMessage:", abortmessage);
				}

				Fdt1Connection connection;
				lock (_connections)
				{
					connection = _connections.FirstOrDefault(it => it.IsMatch(abortmessage.CommunicationReference));
				}
				if (connection == null)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogInfo("error: no connection found");
					}

					return;
				}

				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("Calling FDT1 child OnAbort with communcation reference : " +
										   abortmessage.CommunicationReference.ToString("D", CultureInfo.InvariantCulture));
				}

				// The FDT 1 child gets the reference as a string produced by GuidConverter, the
				// same converter used for protocol ids in this class.
				connection.OnAbort(GuidConverter.GuidToString(abortmessage.CommunicationReference));
				lock (_connections)
				{
					_connections.Remove(connection);
				}
			}
			catch (Exception e)
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogException(e);
				}
			}
			finally
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("*** Leave ConnectCallback");
				}
			}
		}

		private void ConnectProgress(ProgressInfo progressinfo, object asyncstate)
		{
			// We do absolutely nothing here, since we don't care about progress codes
			// Reason for this function, is, that it is NOT allowed to pass null here
		}

		private void DisconnectCallback(IAsyncResult asyncResult)
		{
			if (_interopLogger != null)
			{
				_interopLogger.LogInfo("*** Enter DisconnectCallback");
			}

			try
			{
				DisconnectResponse disconnectResponse = null;
				string fieldbusFrame = null;
				Fdt1Connection connection;

				// Disconnects started by DisconnectRequest always pass an InvocationInfo; any
				// other state is treated as an invalid reference.
				var transactionInfo = asyncResult.AsyncState as InvocationInfo;

				if (transactionInfo == null)
				{
					throw new FdtInvalidReferenceException
						(Resources.RuntimeFrameResources.FdtInvalidReferenceExceptionInvalidAsyncResultForExcpectedAsyncState);
				}

				try
				{
					lock (_connections)
					{
						// The connection is found by the communication reference recorded when the
						// disconnect was queued, not by the invoke id.
						connection = _connections.FirstOrDefault(it => it.IsMatch(transactionInfo.CommunicationReference));
					}
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					return;
				}

				FdtCommunicationSchemaTransformer transformer;
				try
				{
					// A missing connection makes ProtocolId throw here, so the method logs and
					// returns before ending the FDT 2 operation.
					transformer = GetTransformer(connection.ProtocolId);
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					return;
				}

				try
				{
					var commChannel = _commChannelContainer.Fdt2CommunicationChannel;
					disconnectResponse = commChannel.EndDisconnect(asyncResult);
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}
				}

				try
				{
					if (disconnectResponse != null)
					{
						fieldbusFrame = TransformerXmlHelper.ProcessXml(transformer.CreateDisconnectResponseXml(disconnectResponse));
					}
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}
				}

				// A failed EndDisconnect or a failed transformation both leave the frame empty, so
				// the child then receives an error document instead.
				if (string.IsNullOrEmpty(fieldbusFrame))
				{
					fieldbusFrame = TransformerXmlHelper.ProcessXml(transformer.CreateCommunicationErrorXmlForResponses(_commChannelContainer.DtmSystemGuiLabel));
				}

				if (_interopLogger != null)
				{
					_interopLogger.LogDataType("-> ConnectResponse from FDT2 parent", disconnectResponse);
					_interopLogger.LogXml("<- Connect Response xml going to FDT1 child", fieldbusFrame);
				}

				try
				{
					// Answering the child, releasing the connection and removing it each run in
					// turn, and each is guarded on its own. A failure in one step is logged and
					// the later steps still run.
					connection.DisconnectResponse(transactionInfo.InvokeId, fieldbusFrame);
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}
				}

				try
				{
					connection.ReleaseConnection();
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}
				}
				lock (_connections)
				{
					_connections.Remove(connection);
				}
			}
			finally
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("*** Leave DisconnectCallback");
				}
			}
		}

		private void DisconnectProgress(ProgressInfo progressinfo, object asyncstate)
		{
			// We do absolutely nothing here, since we don't care about progress codes
			// Reason for this function, is, that it is NOT allowed to pass null here
		}

		/// <summary>
		/// Completes a transaction started by TransactionRequest and answers the child with the
		/// invoke id carried in the InvocationInfo.
		/// </summary>
		private void CommunicationCallback(IAsyncResult asyncResult)
		{
			if (_interopLogger != null)
			{
				_interopLogger.LogInfo("*** Enter CommunicationCallback");
			}

			try
			{
				TransactionResponse transactionResponse = null;
				string fieldbusFrame = string.Empty; // default to empty string
				Fdt1Connection connection = null;

				var transactionInfo = asyncResult.AsyncState as InvocationInfo;

				if (transactionInfo == null)
				{
					throw new FdtInvalidReferenceException
						(Resources.RuntimeFrameResources.FdtInvalidReferenceExceptionInvalidAsyncResultForExcpectedAsyncState);
				}

				FdtCommunicationSchemaTransformer transformer;
				FdtCommunicationChannel commChannel;
				FdtList<TransactionResponse> responses;

				try
				{
					commChannel = _commChannelContainer.Fdt2CommunicationChannel;
					// The channel is ended before the connection lookup, so the FDT 2 operation is
					// completed even when no connection is found afterwards.
					responses = commChannel.EndCommunicationRequest(asyncResult);
					// Only the first response in the list is forwarded. An empty list makes the
					// index throw, which is logged and leaves transactionResponse null, so an
					// error document is sent.
					transactionResponse = responses[0];
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}
				}

				lock (_connections)
				{
					try
					{
						// No matching connection means the response cannot be delivered, so the
						// method returns without notifying anyone.
						connection = _connections.FirstOrDefault(it => it.IsMatch(transactionInfo.CommunicationReference));
						if (connection == null)
						{
							return;
						}
					}
					catch (Exception e)
					{
						if (_interopLogger != null)
						{
							_interopLogger.LogException(e);
						}

						return;
					}
				}

				try
				{
					transformer = GetTransformer(connection.ProtocolId);
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}

					return;
				}

				if (transactionResponse != null)
				{
					try
					{
						fieldbusFrame = TransformerXmlHelper.ProcessXml(transformer.CreateTransactionResponseXml(transactionResponse));

						var ffconnection = connection as Fdt1FFConnection;
						if (ffconnection != null)
						{
							// FF connections rework the transformed frame using the raw FDT 2
							// response before it goes to the child.
							fieldbusFrame = ffconnection.ProcessResponse(transactionResponse, fieldbusFrame);
						}
					}
					catch (Exception e)
					{
						if (_interopLogger != null)
						{
							_interopLogger.LogException(e);
						}
					}
				}

				// The error document covers both a missing response and a failed transformation,
				// since either leaves the frame empty.
				if (string.IsNullOrEmpty(fieldbusFrame))
				{
					fieldbusFrame = TransformerXmlHelper.ProcessXml(transformer.CreateCommunicationErrorXmlForResponses(_commChannelContainer.DtmSystemGuiLabel));
				}

				if (_interopLogger != null)
				{
					_interopLogger.LogDataType("-> TransactionResponse from FDT2 parent", transactionResponse);
					_interopLogger.LogXml("<- Transaction Response xml going to FDT1 child", fieldbusFrame);
				}

				try
				{
					// The invoke id is the one stored when the request was queued, so the child
					// can pair this response with its TransactionRequest call.
					connection.TransactionResponse(transactionInfo.InvokeId, fieldbusFrame);
				}
				catch (Exception e)
				{
					if (_interopLogger != null)
					{
						_interopLogger.LogException(e);
					}
				}
			}
			finally
			{
				if (_interopLogger != null)
				{
					_interopLogger.LogInfo("*** Leave CommunicationCallback");
				}
			}
		}

		private void CommunicationProgress(ProgressInfo<FdtList<TransactionResponse>> progressinfo, object asyncstate)
		{
			// We do absolutely nothing here, since we don't care about progress codes
			// Reason for this function, is, that it is NOT allowed to pass null here
		}

		/// <summary>
		/// Resolves the interop manager from the IoC container on every call and asks it for the
		/// transformer registered for the given protocol id.
		/// </summary>
		private FdtCommunicationSchemaTransformer GetTransformer(Guid protocolId)
		{
			var interopManager = IocContainer.Resolve<IFdtInteropManager>();
			var transformer = interopManager.GetFdtCommunicationSchemaTransformer(protocolId);

			return transformer;
		}

		#endregion

		#region Fields

		/// <summary>
		/// Holds one entry per connect started by ConnectRequest. The list is also the lock object,
		/// and every read or write of it in this class happens inside lock (_connections).
		/// </summary>
		private readonly List<Fdt1Connection> _connections;
		private readonly CommChannelContainer _commChannelContainer;
		/// <summary>
		/// Passed into every ConnectRequest built by the transformer.
		/// </summary>
		private readonly string _childSystemTag;

		/// <summary>
		/// Abort, DisconnectRequest and TransactionRequest use only the first entry to choose a
		/// transformer, while ConnectRequest sends every entry's id upward.
		/// </summary>
		private readonly IEnumerable<BusCategory> _activeProtocols;
		private readonly InteropLogger _interopLogger;

		#endregion

		#region Nested Type

		/// <summary>
		/// Async state for disconnect and transaction requests, pairing the FDT 1 invoke id used to
		/// answer the child with the communication reference used to find the connection. Connect
		/// requests pass the bare invoke id string instead.
		/// </summary>
		private class InvocationInfo
		{
			public InvocationInfo(string invokeId, Guid communicationReference)
			{
				InvokeId = invokeId;
				CommunicationReference = communicationReference;
			}

			public string InvokeId { get; private set; }

			public Guid CommunicationReference { get; private set; }
		}

		#endregion Nested Type
	}
}
