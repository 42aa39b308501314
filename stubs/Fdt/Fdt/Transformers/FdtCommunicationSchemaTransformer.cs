// Stand-in for the FDT 2 common components (Fdt.Transformers): the protocol transformer between the FDT 1.2
// communication XML (connect, transaction, subscribe, disconnect, both ways) and the FDT 2 communication data types.
// Protocol-neutral: the requests are read from and the responses written as data contract XML (TransformerXml).
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt.Communication;

namespace Fdt.Transformers
{
    public class FdtCommunicationSchemaTransformer
    {
        public ConnectRequest CreateConnectRequestFromXml(string connectRequestXml, string systemGuiLabel, string communicationChannelId, List<Guid> supportedProtocolIds)
        {
            ConnectRequest request = TransformerXml.Read<ConnectRequest>(connectRequestXml) ?? new ConnectRequest();
            if (request.ProtocolId == Guid.Empty && supportedProtocolIds != null && supportedProtocolIds.Any())
            {
                request.ProtocolId = supportedProtocolIds.First();
            }

            return request;
        }

        public DisconnectRequest CreateDisconnectRequestFromXml(string disconnectRequestXml)
        {
            return TransformerXml.Read<DisconnectRequest>(disconnectRequestXml) ?? new DisconnectRequest();
        }

        public TransactionRequest CreateTransactionRequestFromXml(string transactionRequestXml)
        {
            return TransformerXml.Read<TransactionRequest>(transactionRequestXml) ?? new TransactionRequest();
        }

        public SubscribeRequest CreateSubscribeRequestFromXml(string subscribeRequestXml)
        {
            return TransformerXml.Read<SubscribeRequest>(subscribeRequestXml) ?? new SubscribeRequest();
        }

        public UnsubscribeRequest CreateUnsubscribeRequestFromXml(string unsubscribeRequestXml)
        {
            return TransformerXml.Read<UnsubscribeRequest>(unsubscribeRequestXml) ?? new UnsubscribeRequest();
        }

        public string CreateConnectResponseXml(ConnectResponse connectResponse)
        {
            return TransformerXml.Write("ConnectResponse", connectResponse);
        }

        public string CreateDisconnectResponseXml(DisconnectResponse disconnectResponse)
        {
            return TransformerXml.Write("DisconnectResponse", disconnectResponse);
        }

        public string CreateTransactionResponseXml(TransactionResponse transactionResponse)
        {
            return TransformerXml.Write("TransactionResponse", transactionResponse);
        }

        public string CreateSubscribeResponseXml(SubscribeResponse subscribeResponse)
        {
            return TransformerXml.Write("SubscribeResponse", subscribeResponse);
        }

        public string CreateUnsubscribeResponseXml(UnsubscribeResponse unsubscribeResponse)
        {
            return TransformerXml.Write("UnsubscribeResponse", unsubscribeResponse);
        }

        // the other direction: an FDT 2 client's requests to an FDT 1.2 communication channel and its answers

        public string CreateConnectRequestXml(ConnectRequest connectRequest)
        {
            return TransformerXml.Write("ConnectRequest", connectRequest);
        }

        public ConnectResponse CreateConnectResponseFromXml(string connectResponseXml)
        {
            return TransformerXml.Read<ConnectResponse>(connectResponseXml) ?? new ConnectResponse();
        }

        public string CreateDisconnectRequestXml(DisconnectRequest disconnectRequest)
        {
            return TransformerXml.Write("DisconnectRequest", disconnectRequest);
        }

        public DisconnectResponse CreateDisconnectResponseFromXml(string disconnectResponseXml)
        {
            return TransformerXml.Read<DisconnectResponse>(disconnectResponseXml) ?? new DisconnectResponse();
        }

        /// <summary>The transaction request of the connection with the given communication reference.</summary>
        public string CreateTransactionRequestXml(TransactionRequest transactionRequest, Guid communicationReference)
        {
            return TransformerXml.Write("TransactionRequest", transactionRequest, new ConnectResponse { CommunicationReference = communicationReference });
        }

        public TransactionResponse CreateTransactionResponseFromXml(string transactionResponseXml)
        {
            return TransformerXml.Read<TransactionResponse>(transactionResponseXml) ?? new TransactionResponse();
        }

        /// <summary>The response to a transaction request that got no answer data.</summary>
        public TransactionResponse CreateEmptyTransactionResponse(TransactionRequest transactionRequest)
        {
            return new TransactionResponse { Id = transactionRequest.Id };
        }

        public string CreateSubscribeRequestXml(SubscribeRequest subscribeRequest)
        {
            return TransformerXml.Write("SubscribeRequest", subscribeRequest);
        }

        public SubscribeResponse CreateSubscribeResponseFromXml(string subscribeResponseXml)
        {
            return TransformerXml.Read<SubscribeResponse>(subscribeResponseXml) ?? new SubscribeResponse();
        }

        public string CreateUnsubscribeRequestXml(UnsubscribeRequest unsubscribeRequest)
        {
            return TransformerXml.Write("UnsubscribeRequest", unsubscribeRequest);
        }

        public UnsubscribeResponse CreateUnsubscribeResponseFromXml(string unsubscribeResponseXml)
        {
            return TransformerXml.Read<UnsubscribeResponse>(unsubscribeResponseXml) ?? new UnsubscribeResponse();
        }

        /// <summary>True when the channel answered with a communication error (see <see cref="CreateCommunicationErrorXmlForResponses"/>).</summary>
        public bool IsCommunicationError(string responseXml)
        {
            return System.Xml.Linq.XElement.Parse(responseXml).Name.LocalName == "CommunicationError";
        }

        public CommunicationError CreateCommunicationErrorFromXml(string communicationErrorXml)
        {
            return TransformerXml.Read<CommunicationError>(communicationErrorXml);
        }

        /// <summary>The abort of the connection whose communication reference FDT 1.2 reports.</summary>
        public AbortMessage CreateOnAbortMessage(string communicationReference)
        {
            return new AbortMessage { CommunicationReference = new Guid(communicationReference) };
        }

        /// <summary>A response that reports a failed communication of the DTM with the given label.</summary>
        public string CreateCommunicationErrorXmlForResponses(string systemGuiLabel)
        {
            return TransformerXml.Write("CommunicationError", new CommunicationError(CommunicationErrors.Other, systemGuiLabel));
        }
    }
}
