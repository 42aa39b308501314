/*
 * Bridges FDT 1.0 communication calls, which arrive as XML strings, onto the ICommunication and
 * ISubscription services of an FDT 2.0 communication channel. Each connect request creates a
 * ConnectionFdt1 and keeps it in a locked list. Later abort, disconnect and transaction calls find
 * it again by the CommunicationReference GUID parsed from their XML. Requests become FDT 2.0
 * objects through the connection's schema transformer and are sent from thread-pool work items, so
 * the FDT 1.0 call returns as soon as the work is queued. Completion callbacks turn FDT 2.0
 * responses back into FDT 1.0 XML, falling back to a communication-error XML, and hand it to the
 * connection. When the channel container is disposed, the remaining connections are dropped and,
 * optionally, disconnected.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Xml;
using Fdt;
using Fdt.Communication;
using Fdt.Transformers;
using Ralronex.Fdt100;

using MelmeNix.DtmInterop.Utilities;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>
    /// Implements IFdtCommunication explicitly, so its operations are reached only through that
    /// interface. One instance serves one FDT 2.0 channel container.
    /// </summary>
    internal class InteropCommunicationFdt1 : BaseAspectsInterop12, IFdtCommunication
    {
        /// <summary>
        /// The container's FDT 2.0 channel supplies m_Communication and m_Subscription. Its
        /// Disposed event clears every registered connection.
        /// </summary>
        private readonly ICommChannelContainerFdt2 m_CommChannelContainer;
        /// <summary>
        /// The container id as a GUID string, passed into each FDT 2.0 connect request built in
        /// ConnectRequest.
        /// </summary>
        private readonly string m_CommChannelContainerId;
        /// <summary>
        /// Protocols the DTM requires that the container offers, computed once by
        /// GetConnectionProtocols. It is never null, because the constructor replaces null with an
        /// empty array.
        /// </summary>
        private readonly IReadOnlyCollection<BusProtocol> m_ContainerSupportedProtocols;
        /// <summary>
        /// Open connections, guarded by m_Lock. ConnectRequest adds them; abort, disconnect
        /// completion and container disposal remove them.
        /// </summary>
        private readonly List<ConnectionFdt1> m_Connections;
        /// <summary>
        /// Guards every read and write of m_Connections, since callbacks and queued work run on
        /// thread-pool threads.
        /// </summary>
        private readonly object m_Lock;
        /// <summary>
        /// May be null; every use goes through ?. so logging is optional.
        /// </summary>
        private readonly IInteropLogger m_Logger;
        private readonly ICommunication m_Communication;
        private readonly ISubscription m_Subscription;


        /// <summary>
        /// The base constructor runs first, so BaseAspects is already set when
        /// GetConnectionProtocols reads it. A null commChannel throws before the Disposed handler
        /// is attached.
        /// </summary>
        public InteropCommunicationFdt1(IBaseAspects aspects, ICommChannelContainerFdt2 commChannel, Guid commChannelId) : base(aspects)
        {
            m_CommChannelContainer = commChannel ?? throw new ArgumentNullException(nameof(commChannel));
            m_CommChannelContainer.Disposed += OnCommChannelContainerDisposed;
            m_CommChannelContainerId = GuidConverter.GuidToString(commChannelId);
            // The protocol list is a snapshot taken here, so ConnectRequest works from this list
            // for the whole lifetime of the instance.
            m_ContainerSupportedProtocols = GetConnectionProtocols(commChannel, commChannelId) ?? Array.Empty<BusProtocol>();
            m_Communication = m_CommChannelContainer.Fdt2CommunicationChannel.Communication;
            m_Subscription = m_CommChannelContainer.Fdt2CommunicationChannel.Subscription;
            m_Connections = new List<ConnectionFdt1>();
            m_Lock = new object();
            // Resolved with false, while the transformer manager and the project below are
            // resolved with true. The logger is treated as optional throughout.
            this.m_Logger = IocContainer.Resolve<IInteropLogger>(false);
        }



        /// <summary>
        /// Fdt 1.0 addition for ICommunication
        /// </summary>
        /// <param name="xmlMessage"></param>
        void IFdtCommunication.Abort(string xmlMessage)
        {
            m_Logger?.LogInfo("Entered IFdtCommunication.Abort.");
            m_Logger?.LogXml("Abort Message", xmlMessage);

            try
            {
                // The reference comes from the application element of the XML. If nothing parses,
                // Guid.Empty is used, and the result then rests on how each connection's IsMatch
                // treats that value.
                var fdt1CommunicationRef = ParseConnectionreference(xmlMessage);
                var connection = GetConnection(fdt1CommunicationRef);
                if (connection == null)
                {
                    m_Logger?.LogInfo($"Cannot find the connection for CommunicationReference={fdt1CommunicationRef}!");
                    return;
                }

                // The FDT 2.0 request is built before the connection is released and removed,
                // because only this request object is needed afterwards.
                var disconnectRequest = connection.Transformer.CreateDisconnectRequestFromXml(xmlMessage);

                try
                {
                    // A release failure is only logged and does not stop removal or the
                    // disconnect. Once the request is built, an abort always drops the connection
                    // locally.
                    connection.ReleaseConnection();
                }
                catch (Exception e)
                {
                    m_Logger?.LogException(e);
                }

                lock (m_Lock)
                {
                    // Removed before the disconnect is even queued, so any later FDT 2.0 abort or
                    // response for this reference finds no connection.
                    m_Connections.Remove(connection);
                }

                // The FDT 2.0 disconnect is queued after local cleanup. Its completion only ends
                // the call and logs, so no disconnect response goes back to the connection, unlike
                // in DisconnectRequest.
                ThreadPool.QueueUserWorkItem((s) =>
                {
                    try
                    {
                        m_Communication.BeginDisconnect(disconnectRequest, null, AbortDisconnectCompleted, null);
                    }
                    catch (Exception ex)
                    {
                        m_Logger?.LogException(ex);
                    }
                });
            }
            catch (Exception e)
            {
                m_Logger?.LogException(e);
            }
            finally
            {
                m_Logger?.LogInfo("Leaving IFdtCommunication.Abort.");
            }
        }

        /// <summary>
        /// Completion for disconnects started by Abort. It ends the asynchronous call so that
        /// errors reach the log; there is no connection left to notify.
        /// </summary>
        private void AbortDisconnectCompleted(IAsyncResult ar)
        {
            m_Logger?.LogInfo("Entered AbortDisconnectCompleted.");
            try
            {
                m_Communication.EndDisconnect(ar);
            }
            catch (Exception ex)
            {
                m_Logger?.LogException(ex);
            }
            finally
            {
                m_Logger?.LogInfo("Leaving AbortDisconnectCompleted.");
            }
        }

        /// <param name="protocolId">For device type protocol id the transformer must be taken from the parent TTD instead of device type node</param>
        /// <param name="transformationGuid">Contains either the same value as ProtocolId or the ProtocolId of the parent TTD instead of device type. The TranformationGuid is required to properly select the namespace for the Communication.xsd properties schema</param>
        bool IFdtCommunication.ConnectRequest(IFdtCommunicationEvents fdtCommunicationEvents, string protocolId, string transformationGuid, string xmlMessage)
        {
            var prId = protocolId;
            m_Logger?.LogInfo("Entered IFdtCommunication.ConnectRequest.");

            try
            {
                // Each guard returns false before any connection is created or any FDT 2.0 call is
                // issued, so the caller gets no later connect callback.
                if (fdtCommunicationEvents == null)
                {
                    m_Logger?.LogInfo("FDT1: error 'fdtCommunicationEvents' is NULL");
                    return false;
                }

                if (string.IsNullOrEmpty(prId))
                {
                    m_Logger?.LogInfo("FDT1: error 'prId' is empty or NULL");
                    return false;
                }

                if (string.IsNullOrEmpty(xmlMessage))
                {
                    m_Logger?.LogInfo("FDT1: error 'xmlMessage' is empty or NULL");
                    return false;
                }

                m_Logger?.LogXml("Connect Request", xmlMessage);

                ConnectionFdt1 connection;
                try
                {
                    // Converts the transformation GUID string to a Guid. A malformed value throws
                    // here, and the catch below makes ConnectRequest return false.
                    var guid = GuidConverter.StringToGuid(transformationGuid);
                    // HART basic to HART FSK substitution. It applies when the feature is enabled,
                    // the DTM asks for HART basic, and the container's shared protocols include
                    // HART FSK but no HART basic. The FSK GUID then selects both the transformer
                    // and the connection type. Example: shared protocols {HART FSK} with
                    // transformationGuid HART basic, so guid becomes HartOperations.HartFsk.
                    if (BaseAspects.HartBasicAndFskInteroperabilityEnabled && HartOperations.IsHartBasic(guid))
                    {
                        if (!m_ContainerSupportedProtocols.Any(HartOperations.IsHartBasic))
                        {
                            if (m_ContainerSupportedProtocols.Any(HartOperations.IsHartFsk))
                            {
                                guid = HartOperations.HartFsk;
                            }
                        }
                    }
                    // The transformer is chosen with the possibly substituted guid, and
                    // CreateConnection receives the same value.
                    var transformer = GetTransformer(guid);
                    connection = CreateConnection(fdtCommunicationEvents, guid, transformer);
                    lock (m_Lock)
                    {
                        // Registered before the FDT 2.0 connect is issued, so the abort callback
                        // below can already find the connection by its reference.
                        m_Connections.Add(connection);
                    }
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                    return false;
                }

                try
                {
                    // The ids of all shared protocols are offered in the FDT 2.0 request, together
                    // with the container id.
                    var protocols = m_ContainerSupportedProtocols?.Select((c) => c.ProtocolId).ToList();

                    // Creates the connect request for FDT 2.0.
                    var connectRequest = connection.Transformer.CreateConnectRequestFromXml(xmlMessage, string.Empty, m_CommChannelContainerId, protocols);
                    // Repeats the HART check from above, this time to rewrite the bus protocol id
                    // inside the built request so it matches the FSK transformer chosen earlier.
                    if (BaseAspects.HartBasicAndFskInteroperabilityEnabled && HartOperations.IsHartBasic(new Guid(transformationGuid)))
                    {
                        if (!m_ContainerSupportedProtocols.Any(HartOperations.IsHartBasic))
                        {
                            if (m_ContainerSupportedProtocols.Any(HartOperations.IsHartFsk))
                            {
                                //Convert hart1 to hart2 protocolId
                                HartOperations.ChangeBusProtocolIdFromHartBasicToHartFsk(connectRequest);
                            }
                        }
                    }
                    m_Logger?.LogDataType("for BeginConnect()", connectRequest);
                    // Sent from the thread pool so the FDT 1.0 caller gets true at once. The real
                    // outcome arrives later through BeginConnectCompleted, and a failure to start
                    // the connect is only logged.
                    ThreadPool.QueueUserWorkItem((s) =>
                    {
                        try
                        {

                            // The abort callback handles aborts raised on the FDT 2.0 side. It
                            // locates the connection by the message's reference, tells it through
                            // OnAbort with the GUID as a string, and removes it from the list. The
                            // InvocationInfo with prId and the connection reaches
                            // BeginConnectCompleted through AsyncState.
                            m_Communication.BeginConnect(connectRequest, (abortMessage) =>
                            {
                                m_Logger?.LogInfo("Entered Fdt2.AbortCallback(ab).");
                                try
                                {
                                    m_Logger?.LogDataType("for Fdt2.AbortCallback(ab)", abortMessage);
                                    var connectionAbort = GetConnection(abortMessage.CommunicationReference);
                                    if (connectionAbort == null)
                                    {
                                        m_Logger?.LogInfo($"We did not find the suitable connection for aborting");
                                        return;
                                    }

                                    m_Logger?.LogInfo($"We aborted {abortMessage.CommunicationReference.ToString("B")}");
                                    connectionAbort.OnAbort(GuidConverter.GuidToString(abortMessage.CommunicationReference));
                                    lock (m_Lock)
                                    {
                                        m_Connections.Remove(connectionAbort);
                                    }
                                }
                                catch (Exception e)
                                {
                                    m_Logger?.LogException(e);
                                }
                                finally
                                {
                                    m_Logger?.LogInfo("Leaving  Fdt2.AbortCallback(ab).");
                                }
                            }, null, BeginConnectCompleted, new InvocationInfo(prId, connection));
                        }
                        catch (Exception ex)
                        {
                            m_Logger?.LogException(ex);
                        }
                    });

                    return true;
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                    return false;
                }
            }
            finally
            {
                m_Logger?.LogInfo("Leaving IFdtCommunication.ConnectRequest.");
            }
        }

        /// <summary>
        /// Create either default 'ConnectionFdt1' or the derived 'FfConnectionFdt1' for the FF H1 protocol.
        /// </summary>
        /// <param name="fdtCommunicationEvents"></param>
        /// <param name="transformerGuid"></param>
        /// <param name="cfcTransformer"></param>
        /// <returns></returns>
        private static ConnectionFdt1 CreateConnection(IFdtCommunicationEvents fdtCommunicationEvents, Guid transformerGuid, FdtCommunicationSchemaTransformer cfcTransformer)
        {
            // Compared with the final transformer GUID from ConnectRequest, which already includes
            // any HART substitution.
            if (transformerGuid == FFOperations.FFH1ProtocolId)
            {
                return new FfConnectionFdt1(fdtCommunicationEvents, cfcTransformer);
            }
            else
            {
                return new ConnectionFdt1(fdtCommunicationEvents, cfcTransformer);
            }
        }



        bool IFdtCommunication.DisconnectRequest(string commRef, string xmlMessage)
        {
            m_Logger?.LogInfo("Entered IFdtCommunication.DisconnectRequest.");

            try
            {
                // commRef is only checked here and carried to the completion. The connection
                // itself is found from the reference inside xmlMessage.
                if (string.IsNullOrEmpty(commRef))
                {
                    m_Logger?.LogInfo("FDT1: error 'commRef' is empty or NULL");
                    return false;
                }

                if (string.IsNullOrEmpty(xmlMessage))
                {
                    m_Logger?.LogInfo("FDT1: error 'xmlMessage' is empty or NULL");
                    return false;
                }

                m_Logger?.LogXml("Disconnect Request", xmlMessage);

                var fdt1CommunicationRef = ParseConnectionreference(xmlMessage);
                // Unlike in Abort, a missing connection makes this call return false.
                var connection = GetConnection(fdt1CommunicationRef);
                if (connection == null)
                {
                    m_Logger?.LogInfo(string.Format("IFdtCommunication.DisconnectRequest: there is no connection found for CommunicationReference={0}!", fdt1CommunicationRef));
                    return false;
                }

                // The connection stays registered until BeginDisconnectCompleted has delivered the
                // response and released it.
                var disconnectRequest = connection.Transformer.CreateDisconnectRequestFromXml(xmlMessage);

                m_Logger?.LogDataType("DisconnectRequest", disconnectRequest);


                ThreadPool.QueueUserWorkItem((s) =>
                {
                    try
                    {
                        // The InvocationInfo carries commRef and the connection to
                        // BeginDisconnectCompleted through AsyncState.
                        m_Communication.BeginDisconnect(disconnectRequest, null, BeginDisconnectCompleted, new InvocationInfo(commRef, connection));
                    }
                    catch (Exception ex)
                    {
                        m_Logger?.LogException(ex);
                    }
                });

                return true;
            }
            catch (Exception e)
            {
                m_Logger?.LogException(e);
                return false;
            }
            finally
            {
                m_Logger?.LogInfo("Leaving IFdtCommunication.DisconnectRequest.");
            }
        }


        bool IFdtCommunication.TransactionRequest(string protocolId, string xmlMessage)
        {
            m_Logger?.LogInfo("Entered IFdtCommunication.TransactionRequest.");

            try
            {
                if (string.IsNullOrEmpty(protocolId))
                {
                    m_Logger?.LogInfo("FDT1: error 'protocolId' is empty or NULL");
                    return false;
                }

                if (string.IsNullOrEmpty(xmlMessage))
                {
                    m_Logger?.LogInfo("FDT1: error 'xmlMessage' is empty or NULL");
                    return false;
                }

                m_Logger?.LogXml("TransactionRequest", xmlMessage);

                // Get the CommunicationReference of the connection.
                var connectionRef = ParseConnectionreference(xmlMessage);

                var connection = GetConnection(connectionRef);
                if (connection == null)
                {
                    m_Logger?.LogInfo(string.Format("There is not connection found for CommunicationReference={0}!", connectionRef));
                    return false;
                }

                object fdt2Message;
                // Create the FDT 2.0 communication messages from the FDT 1.0 XML.
                try
                {
                    // The result is checked by its type below, where transaction, subscribe and
                    // unsubscribe requests each take their own path. A parse error returns false.
                    fdt2Message = TransactionFdt1.ParseTransactionRequest(xmlMessage, connection.Transformer);
                }
                catch (Exception e)
                {
                    m_Logger?.LogException(e);
                    return false;
                }

                // Dispatches by runtime type. Any other type throws NotSupportedException, and a
                // null result throws on GetType; the outer catch turns both into false.
                if (fdt2Message is TransactionRequest tr)
                {
                    return ProcessTransactionRequest(tr, protocolId, xmlMessage, connectionRef, connection);
                }
                if (fdt2Message is SubscribeRequest subscribeRequest)
                {
                    return ProcessSubscribeRequest(subscribeRequest, protocolId, connection);
                }
                if (fdt2Message is UnsubscribeRequest unsubscribeRequest)
                {
                    return ProcessUnsubscribeRequest(unsubscribeRequest, protocolId, connection);
                }

                throw new NotSupportedException("Unsupported transaction request " + fdt2Message.GetType().Name);
            }
            catch (Exception e)
            {
                m_Logger?.LogException(e);
                return false;
            }
            finally
            {
                m_Logger?.LogInfo("Leaving IFdtCommunication.TransactionRequest.");
            }
        }


        /// <summary>
        /// Lets the connection adjust the FDT 2.0 request, then sends it as a one-element list. The
        /// connectionRef parameter is overwritten with the reference the connection reports, so the
        /// send targets that value rather than the one parsed from the XML.
        /// </summary>
        private bool ProcessTransactionRequest(TransactionRequest fdt2TransactionRequest, string protocolId, string xmlMessage, Guid connectionRef, ConnectionFdt1 connection)
        {
            try
            {
                // Create the FDT 2.0 communication request.
                fdt2TransactionRequest = connection.ProcessRequest(xmlMessage, fdt2TransactionRequest, out var conReference);
                // Reassigned before the lambda below is created and never changed afterwards, so
                // the queued call sees the connection's reference.
                connectionRef = conReference;
            }
            catch (Exception e)
            {
                m_Logger?.LogException(e);
                return false;
            }

            this.m_Logger?.LogDataType($"TransactionRequest for {connection.CommunicationReference}", fdt2TransactionRequest);

            // Send the communication message to the channel.
            try
            {
                ThreadPool.QueueUserWorkItem((s) =>
                {
                    try
                    {
                        // The single request is wrapped in an FdtList, and
                        // BeginCommunicationRequestCompleted reads back only element 0 of the
                        // response list.
                        m_Communication.BeginCommunicationRequest(new FdtList<TransactionRequest>(fdt2TransactionRequest), connectionRef, null, BeginCommunicationRequestCompleted, new InvocationInfo(protocolId, connection));
                    }
                    catch (Exception ex)
                    {
                        m_Logger?.LogException(ex);
                    }
                });

                // True only means the send was queued. The response reaches the connection later,
                // on another thread.
                return true;
            }
            catch (Exception e)
            {
                m_Logger?.LogException(e);
                return false;
            }
            finally
            {
                m_Logger?.LogInfo("Leaving IFdtCommunication.TransactionRequest.");
            }
        }
        /// <summary>
        /// Starts an FDT 2.0 subscription for the connection. Ending the start goes to
        /// BeginSubscriptionInitializationCompleted, which records the invoke id. Later
        /// subscription data arrives through the callback lambda.
        /// </summary>
        private bool ProcessSubscribeRequest(SubscribeRequest subscribeRequest, string protocolId, ConnectionFdt1 connection)
        {
            var request = subscribeRequest;

            m_Logger?.LogDataType($"SubscribeRequest for {request.CommunicationReference}", request);

            // Send the communication message to the channel.
            try
            {
                ThreadPool.QueueUserWorkItem((s) =>
                {
                    try
                    {

                        // The lambda is the subscription data callback. Each delivered response is
                        // matched to a connection by its own reference and answered under
                        // Fdt1SubscriptionInvokeId as it stands at that moment, which
                        // BeginSubscriptionInitializationCompleted sets.
                        m_Subscription.BeginSubscriptionInitialization(request, null, (subscribeResponse) =>
                        {

                            // Looked up by the response's reference, not through the captured
                            // connection, so data for a connection that was removed meanwhile is
                            // skipped with a log entry.
                            var fdtConnection = GetConnection(subscribeResponse.CommunicationReference);
                            if (fdtConnection == null)
                            {
                                m_Logger?.LogInfo($"Can not find suitable connection for tr.CommunicationReference={subscribeResponse.CommunicationReference}, connectionRef={"n/a"}!");
                                return;
                            }

                            var invokeId = fdtConnection.Fdt1SubscriptionInvokeId;

                            ProcessResponse(subscribeResponse, invokeId, fdtConnection);
                        }, BeginSubscriptionInitializationCompleted, new InvocationInfo(protocolId, connection));
                    }
                    catch (Exception ex)
                    {
                        m_Logger?.LogException(ex);
                    }
                });

                return true;
            }
            catch (Exception e)
            {
                m_Logger?.LogException(e);
                return false;
            }
        }

        /// <summary>
        /// Completes the subscription start. It turns the SubscribeResponse into FDT 1.0 XML, using
        /// error XML if ending or transformation failed, and sends it under the invoke id taken
        /// from AsyncState.
        /// </summary>
        private void BeginSubscriptionInitializationCompleted(IAsyncResult ar)
        {
            m_Logger?.LogInfo("Entered IFdtCommunication.ProcessEvents.");
            try
            {
                SubscribeResponse subscribeResponse = null;
                var xmlMessage = string.Empty;
                var invocationInfo = ar.AsyncState as InvocationInfo;
                if (invocationInfo == null)
                {
                    // A foreign AsyncState throws out of this callback after the finally has
                    // logged; no response is sent.
                    throw new FdtInvalidReferenceException(RuntimeFrameResources.FdtInvalidReferenceExceptionInvalidAsyncResultForExcpectedAsyncState);
                }

                var connection = invocationInfo.Connection;

                try
                {
                    subscribeResponse = m_Subscription.EndSubscriptionInitialization(ar);
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }

                if (subscribeResponse != null)
                {
                    try
                    {
                        xmlMessage = TransformerXmlHelper.ProcessXml(connection.Transformer.CreateSubscribeResponseXml(subscribeResponse));
                    }
                    catch (Exception ex)
                    {
                        m_Logger?.LogException(ex);
                    }
                }

                // Reached with empty XML when EndSubscriptionInitialization threw or returned
                // null, or when the transformer failed. The connection still receives a response.
                if (string.IsNullOrEmpty(xmlMessage))
                {
                    xmlMessage = (connection.Transformer).CreateCommunicationErrorXmlForResponses(m_CommChannelContainer.DtmSystemGuiLabel);
                    xmlMessage = TransformerXmlHelper.ProcessXml(xmlMessage);
                }

                m_Logger?.LogDataType("EndSubscriptionInitialization()", subscribeResponse);
                m_Logger?.LogXml("SubscriptionResponse", xmlMessage);

                try
                {
                    connection.TransactionResponse(invocationInfo.InvokeId, xmlMessage);
                    // Stored only when the response was delivered without error, because both
                    // calls share one try. The subscription data callback reads this id.
                    connection.Fdt1SubscriptionInvokeId = invocationInfo.InvokeId;
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }
            }
            finally
            {
                m_Logger?.LogInfo("Leaving IFdtCommunication.ProcessEvents.");
            }
        }

        /// <summary>
        /// Works like ProcessSubscribeRequest but without a data callback. Its completion clears
        /// the stored subscription invoke id.
        /// </summary>
        private bool ProcessUnsubscribeRequest(UnsubscribeRequest unsubscribeRequest, string protocolId, ConnectionFdt1 connection)
        {
            var request = unsubscribeRequest;

            m_Logger?.LogDataType($"UnsubscribeRequest for {request.CommunicationReference}", request);

            // Send the communication message to the channel.
            try
            {
                ThreadPool.QueueUserWorkItem((s) =>
                {
                    try
                    {
                        m_Subscription.BeginSubscriptionTermination(request, null, EndSubscriptionTermination, new InvocationInfo(protocolId, connection));
                    }
                    catch (Exception ex)
                    {
                        m_Logger?.LogException(ex);
                    }
                });

                return true;
            }
            catch (Exception e)
            {
                m_Logger?.LogException(e);
                return false;
            }
        }

        /// <summary>
        /// Completion for unsubscribe. It follows the same pattern as the start: transform the
        /// response, fall back to error XML, then answer under the request's invoke id.
        /// </summary>
        private void EndSubscriptionTermination(IAsyncResult ar)
        {
            m_Logger?.LogInfo("Entered IFdtCommunication.ProcessEvents.");
            try
            {
                UnsubscribeResponse subscribeResponse = null;
                var xmlMessage = string.Empty;
                var invocationInfo = ar.AsyncState as InvocationInfo;
                if (invocationInfo == null)
                {
                    throw new FdtInvalidReferenceException(RuntimeFrameResources.FdtInvalidReferenceExceptionInvalidAsyncResultForExcpectedAsyncState);
                }

                var connection = invocationInfo.Connection;

                try
                {
                    subscribeResponse = m_Subscription.EndSubscriptionTermination(ar);
                    // Cleared only when ending the termination succeeds. On failure the old id
                    // stays, and later subscription data still uses it.
                    connection.Fdt1SubscriptionInvokeId = string.Empty;
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }

                if (subscribeResponse != null)
                {
                    try
                    {
                        xmlMessage = TransformerXmlHelper.ProcessXml(connection.Transformer.CreateUnsubscribeResponseXml(subscribeResponse));
                    }
                    catch (Exception ex)
                    {
                        m_Logger?.LogException(ex);
                    }
                }

                if (string.IsNullOrEmpty(xmlMessage))
                {
                    xmlMessage = (connection.Transformer).CreateCommunicationErrorXmlForResponses(m_CommChannelContainer.DtmSystemGuiLabel);
                    xmlMessage = TransformerXmlHelper.ProcessXml(xmlMessage);
                }

                m_Logger?.LogDataType("EndSubscriptionInitialization()", subscribeResponse);
                m_Logger?.LogXml("SubscriptionResponse", xmlMessage);

                try
                {
                    // Sent under this unsubscribe request's own invoke id, not under the stored
                    // subscription id.
                    connection.TransactionResponse(invocationInfo.InvokeId, xmlMessage);
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }
            }
            finally
            {
                m_Logger?.LogInfo("Leaving IFdtCommunication.ProcessEvents.");
            }
        }

        /// <summary>
        /// Fdt 1.0 addition for ICommunication
        /// </summary>
        /// <returns></returns>
        string IFdtCommunication.GetSupportedProtocols()
        {
            // Reads the container's full protocol list, not the DTM-filtered
            // m_ContainerSupportedProtocols.
            var supportedProtocols = m_CommChannelContainer.SupportedProtocols;

            // The writer uses the invariant culture. The XML declaration is written raw, so it
            // appears exactly as given, ahead of the root element.
            var writer = new StringWriter(CultureInfo.InvariantCulture);
            var xmlWriter = new XmlTextWriter(writer) { Formatting = Formatting.Indented };
            xmlWriter.WriteRaw("<?xml version=\"1.0\" encoding=\"utf-8\" ?>");
            xmlWriter.WriteStartElement("ProtocolSupport");
            xmlWriter.WriteAttributeString("xmlns", string.Empty, null, "http://www.fdtgroup.org/FDT1.0/CommunicationMessages");
            xmlWriter.WriteAttributeString("xmlns", "xsi", null, "http://www.w3.org/2001/XMLSchema-instance");
            xmlWriter.WriteStartElement("SupportedProtocols");
            // One ProtocolId element per bus protocol: its GUID string as Version, its name as
            // Context, and a Lead child with Status active. An empty list gives a
            // SupportedProtocols element with no children.
            foreach (BusProtocol bp in supportedProtocols)
            {
                xmlWriter.WriteStartElement("ProtocolId");
                xmlWriter.WriteAttributeString("Version", GuidConverter.GuidToString(bp.ProtocolId));
                xmlWriter.WriteAttributeString("Context", bp.ProtocolName);
                xmlWriter.WriteStartElement("Lead");
                xmlWriter.WriteAttributeString("Status", "active");
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
            }
            // Closes only SupportedProtocols; Close then completes the still-open ProtocolSupport
            // root and flushes everything into the StringWriter.
            xmlWriter.WriteEndElement();
            xmlWriter.Close();

            return writer.ToString();
        }

        /// <summary>
        /// Fdt 1.0 addition for ICommunication
        /// </summary>
        /// <param name="xmlMessage"></param>
        /// <returns></returns>
        bool IFdtCommunication.SequenceBegin(string xmlMessage)
        {
            // Sequences are not supported. All three sequence calls report failure without looking
            // at the message.
            return false;
        }


        /// <summary>
        /// Fdt 1.0 addition for ICommunication
        /// </summary>
        /// <param name="xmlMessage"></param>
        /// <returns></returns>
        bool IFdtCommunication.SequenceStart(string xmlMessage)
        {
            return false;
        }

        /// <summary>
        /// Fdt 1.0 addition for ICommunication
        /// </summary>
        /// <param name="xmlMessage"></param>
        /// <returns></returns>
        bool IFdtCommunication.SequenceEnd(string xmlMessage)
        {
            return false;
        }



        /// <summary>
        /// Extracts the CommunicationReference with two regex passes instead of an XML parser:
        /// first the opening application tag, then the first braced GUID inside it. It logs the
        /// whole message and returns Guid.Empty when either pass finds nothing.
        /// </summary>
        private Guid ParseConnectionreference(string xmlMessage)
        {
            // We try to find the '<application ... CommunicationReference="{39C2CB6B-8210-EC4A-9C17-047B891A2F5E}" />'
            var m = Regex.Match(xmlMessage, @"<application[^>]*>");
            if (m.Value.Length > 0)
            {
                // In the above matching we returned the '<application ... CommunicationReference="{39C2CB6B-8210-EC4A-9C17-047B891A2F5E}" />'
                // Now we get just the '{39C2CB6B-8210-EC4A-9C17-047B891A2F5E}'
                m = Regex.Match(m.Value, @"\{[A-Z0-9]{8}-[A-Z0-9]{4}-[A-Z0-9]{4}-[A-Z0-9]{4}-[A-Z0-9]{12}\}");
                if (m.Value.Length > 0)
                {
                    // Now we return the string as GUID
                    return new Guid(m.Value);
                }
            }

            m_Logger?.LogInfo("Error in IFdtCommunication.ConnectionReference: XML message is not parsable:"
                + Environment.NewLine + xmlMessage + Environment.NewLine);

            return Guid.Empty;
        }

        /// <summary>
        /// Intersects three lists: the protocols the DTM of this channel requires, those the
        /// container supports, and those the transformer manager can convert. A null anywhere in
        /// the chain gives null, which the constructor turns into an empty collection.
        /// </summary>
        private IReadOnlyCollection<BusProtocol> GetConnectionProtocols(ICommChannelContainer commChannelContainer, Guid commChannelContainerId)
        {
            var fdt2Protocols = IocContainer.Resolve<IFdtTransformerManager>(true).SupportedProtocols;

            // The runtime DTM list is indexed by the channel id passed to the constructor.
            var dtmCircularReference = IocContainer.Resolve<IDtmRuntimeProject>(true).RuntimeDtmList[commChannelContainerId];
            var dtmProtocols = dtmCircularReference.DTMTypeInfo.RequiredProtocols;
            var containerProtocols = commChannelContainer.SupportedProtocols;
            var result = dtmProtocols?
                .GetMatches(containerProtocols)?
                .GetMatches(fdt2Protocols)?
                .ToList();
            // HART fallback. When the intersection is empty, the container offers HART FSK and the
            // DTM requires HART basic, the container's FSK entries become the result. The
            // transformer manager's list is not consulted in this branch. Example: DTM requires
            // {HART basic}, container offers {HART FSK}; there is no direct match, so result =
            // [HART FSK].
            if (BaseAspects.HartBasicAndFskInteroperabilityEnabled)
            {
                if (result == null || !result.Any())
                {
                    if (containerProtocols != null && dtmProtocols != null)
                    {
                        //Adding HartFsk to the Result since Runtime has HartFsk but dtm requires HartBasic 
                        if (containerProtocols.Any(HartOperations.IsHartFsk) && dtmProtocols.Any(HartOperations.IsHartBasic))
                        {
                            result = containerProtocols.Where(HartOperations.IsHartFsk).ToList();
                        }
                    }
                }
            }
            return result;
        }


        /// <summary>
        /// Copies and clears the list under the lock, so later callbacks no longer find these
        /// connections, then sends any disconnects outside the lock.
        /// </summary>
        private void OnCommChannelContainerDisposed(ICommChannelContainer sender)
        {
            List<ConnectionFdt1> connections;
            lock (m_Lock)
            {
                connections = new List<ConnectionFdt1>(m_Connections);
                m_Connections.Clear();
            }

            if (connections.Count == 0)
                return;

            // Disconnects are sent only when this runtime setting is on. It defaults to false, so
            // by default the connections are simply dropped.
            var sendDisconnect = Settings.GetSetting(DtmRuntimeSettingsKeys.SendDisconnectIfNotDisconnectedByDtmApp, false);
            if (sendDisconnect)
            {
                DisconnectConnectionFdt1Items(connections, m_Communication);
            }
        }

        /// <summary>
        /// Runs synchronously: BeginDisconnect without a callback is followed at once by
        /// EndDisconnect, which waits for each connection in turn. A failure is logged and the loop
        /// moves on. Connections are not released here, and no response reaches the FDT 1.0 side.
        /// </summary>
        private void DisconnectConnectionFdt1Items(List<ConnectionFdt1> connections, ICommunication communication)
        {
            m_Logger?.LogInfo("Entering IFdtCommunication.DisposeInstanceId");

            foreach (var conn in connections)
            {
                try
                {
                    var disconnectRequest = conn.CreateDisconnectRequest();
                    m_Logger?.LogInfo($"We issue a disconnect for communication reference {disconnectRequest.CommunicationReference}");

                    var asyncResult = communication.BeginDisconnect(disconnectRequest, null, null, null);
                    communication.EndDisconnect(asyncResult);
                }
                catch (Exception e)
                {
                    m_Logger?.LogException(e);
                }
            }

            m_Logger?.LogInfo("Leaving IFdtCommunication.DisposeInstanceId");
        }

        /// <summary>
        /// Finishes a connect. It ends the FDT 2.0 call, turns the response into FDT 1.0 XML, and
        /// passes the XML, the invoke id and the raw response to the connection.
        /// </summary>
        private void BeginConnectCompleted(IAsyncResult asyncResult)
        {
            m_Logger?.LogInfo("Entered Fdt2.CommunicationCallback(a).");

            try
            {
                string xmlMessage;
                InvocationInfo invocationInfo;
                ConnectionFdt1 connection;

                try
                {
                    // Without a valid InvocationInfo the method returns before EndConnect, since
                    // no connection is known to notify.
                    invocationInfo = asyncResult.AsyncState as InvocationInfo;
                    if (invocationInfo == null)
                    {
                        throw new FdtInvalidReferenceException(RuntimeFrameResources.FdtInvalidReferenceExceptionInvalidAsyncResultForExcpectedAsyncState);
                    }

                    connection = invocationInfo.Connection;
                }
                catch (Exception e)
                {
                    m_Logger?.LogException(e);
                    return;
                }

                ConnectResponse connectResponse = null;
                try
                {
                    // A failing EndConnect leaves connectResponse null. That selects the error XML
                    // below, and the null is also passed on to ConnectResponse.
                    connectResponse = m_Communication.EndConnect(asyncResult);
                }
                catch (Exception e)
                {
                    m_Logger?.LogException(e);
                }

                try
                {
                    xmlMessage = TransformerXmlHelper.ProcessXml(connectResponse != null
                        ? connection.Transformer.CreateConnectResponseXml(connectResponse)
                        : connection.Transformer.CreateCommunicationErrorXmlForResponses(m_CommChannelContainer.DtmSystemGuiLabel));
                }
                catch (Exception e)
                {
                    m_Logger?.LogException(e);
                    // Second error XML, used if building the first one threw. This one is built
                    // from the container's DtmId rather than from its GUI label.
                    xmlMessage = TransformerXmlHelper.ProcessXml(connection.Transformer.CreateCommunicationErrorXmlForResponses(m_CommChannelContainer.DtmId));
                }

                m_Logger?.LogDataType("EndConnect()", connectResponse);
                m_Logger?.LogXml("Connect Response", xmlMessage);

                try
                {
                    // The connection stays registered whatever the outcome; only abort, disconnect
                    // completion or disposal remove it.
                    connection.ConnectResponse(invocationInfo.InvokeId, xmlMessage, connectResponse);
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }

            }
            finally
            {
                m_Logger?.LogInfo("Leaving Fdt2.CommunicationCallback(a).");
            }
        }

        /// <summary>
        /// Sends the disconnect response, then releases the connection, then unregisters it. A
        /// failure in one step is logged and does not stop the next, so once AsyncState is valid
        /// the connection is always removed.
        /// </summary>
        private void BeginDisconnectCompleted(IAsyncResult ar)
        {
            m_Logger?.LogInfo("Entered BeginDisconnectCompleted.");
            try
            {
                DisconnectResponse disconnectResponse = null;
                string xmlMessage = null;

                // A non-InvocationInfo state throws out of the callback after the finally has
                // logged, and the connection then stays registered.
                var invocationInfo = ar.AsyncState as InvocationInfo;
                if (invocationInfo == null)
                {
                    throw new FdtInvalidReferenceException(RuntimeFrameResources.FdtInvalidReferenceExceptionInvalidAsyncResultForExcpectedAsyncState);
                }
                var connection = invocationInfo.Connection;

                try
                {
                    disconnectResponse = m_Communication.EndDisconnect(ar);
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }

                try
                {
                    if (disconnectResponse != null)
                    {
                        xmlMessage = TransformerXmlHelper.ProcessXml(connection.Transformer.CreateDisconnectResponseXml(disconnectResponse));
                    }
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }

                if (string.IsNullOrEmpty(xmlMessage))
                {
                    xmlMessage = TransformerXmlHelper.ProcessXml(connection.Transformer.CreateCommunicationErrorXmlForResponses(m_CommChannelContainer.DtmSystemGuiLabel));
                }

                m_Logger?.LogDataType("EndDisconnect()", disconnectResponse);
                m_Logger?.LogXml("Disconnect Response", xmlMessage);

                try
                {
                    connection.DisconnectResponse(invocationInfo.InvokeId, xmlMessage);
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }

                try
                {
                    // Released only after the connection has received its disconnect response.
                    connection.ReleaseConnection();
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }

                lock (m_Lock)
                {
                    m_Connections.Remove(connection);
                }
            }
            finally
            {
                m_Logger?.LogInfo("Leaving BeginDisconnectCompleted.");
            }
        }

        /// <summary>
        /// Ends the transaction and takes element 0 of the response list, which matches the single
        /// request sent. An empty or null list, or a failing End, leaves tr null, and
        /// ProcessResponse turns that into error XML.
        /// </summary>
        private void BeginCommunicationRequestCompleted(IAsyncResult ar)
        {
            m_Logger?.LogInfo("Entered BeginCommunicationRequestCompleted.");
            try
            {
                TransactionResponse tr = null;
                var invocationInfo = ar.AsyncState as InvocationInfo;
                if (invocationInfo == null)
                {
                    throw new FdtInvalidReferenceException(RuntimeFrameResources.FdtInvalidReferenceExceptionInvalidAsyncResultForExcpectedAsyncState);
                }
                var connection = invocationInfo.Connection;

                try
                {
                    tr = m_Communication.EndCommunicationRequest(ar)[0];
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }
                ProcessResponse(tr, invocationInfo.InvokeId, connection);
            }
            finally
            {
                m_Logger?.LogInfo("Leaving BeginCommunicationRequestCompleted.");
            }
        }
        /// <summary>
        /// Shared by transaction completions and by subscription data. The transformer builds FDT
        /// 1.0 XML, ProcessXml post-processes it, and the connection then passes it through its own
        /// ProcessResponse. If the result is empty at any point, error XML replaces it, so the
        /// connection always gets a response.
        /// </summary>
        private void ProcessResponse(TransactionResponse tr, string invokeId, ConnectionFdt1 connection)
        {
            var xmlMessage = string.Empty;
            if (tr != null)
            {
                try
                {
                    xmlMessage = TransformerXmlHelper.ProcessXml((connection.Transformer).CreateTransactionResponseXml(tr));
                    // The connection gets the final say over the XML. If it returns an empty
                    // string, the error XML below is used instead.
                    xmlMessage = connection.ProcessResponse(tr, xmlMessage);
                }
                catch (Exception ex)
                {
                    m_Logger?.LogException(ex);
                }
            }

            if (string.IsNullOrEmpty(xmlMessage))
            {
                xmlMessage = TransformerXmlHelper.ProcessXml(connection.Transformer.CreateCommunicationErrorXmlForResponses(m_CommChannelContainer.DtmSystemGuiLabel));
            }

            m_Logger?.LogDataType("EndCommunicationRequest=>TransactionResponse =>", tr);
            m_Logger?.LogXml("TransactionResponse", xmlMessage);

            try
            {
                connection.TransactionResponse(invokeId, xmlMessage);
            }
            catch (Exception ex)
            {
                m_Logger?.LogException(ex);
            }
        }



        /// <summary>
        /// Resolves the transformer manager on every call rather than keeping a reference. The guid
        /// is the possibly HART-substituted one from ConnectRequest.
        /// </summary>
        private FdtCommunicationSchemaTransformer GetTransformer(Guid transformerGuid)
        {
            var transformerManager = IocContainer.Resolve<IFdtTransformerManager>(true);
            return transformerManager.GetFdtCommunicationSchemaTransformer(transformerGuid);
        }

        /// <summary>
        /// Returns the first registered connection whose IsMatch accepts the reference, or null.
        /// The lambda captures a local copy of the parameter, and the lock keeps the list from
        /// changing during the search.
        /// </summary>
        private ConnectionFdt1 GetConnection(Guid connectionRef)
        {
            var connectionRef2Lookup = connectionRef;
            lock (m_Lock)
            {
                return m_Connections.FirstOrDefault((conn) => conn.IsMatch(connectionRef2Lookup));
            }
        }
    }
}
