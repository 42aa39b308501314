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
        public virtual ConnectRequest CreateConnectRequestFromXml(string connectRequestXml, string systemGuiLabel, string communicationChannelId, List<Guid> supportedProtocolIds)
        {
            ConnectRequest request = TransformerXml.Read<ConnectRequest>(connectRequestXml) ?? new ConnectRequest();
            if (request.ProtocolId == Guid.Empty && supportedProtocolIds != null && supportedProtocolIds.Any())
            {
                request.ProtocolId = supportedProtocolIds.First();
            }

            return request;
        }

        public virtual DisconnectRequest CreateDisconnectRequestFromXml(string disconnectRequestXml)
        {
            return TransformerXml.Read<DisconnectRequest>(disconnectRequestXml) ?? new DisconnectRequest();
        }

        public virtual TransactionRequest CreateTransactionRequestFromXml(string transactionRequestXml)
        {
            return TransformerXml.Read<TransactionRequest>(transactionRequestXml) ?? new TransactionRequest();
        }

        public virtual SubscribeRequest CreateSubscribeRequestFromXml(string subscribeRequestXml)
        {
            return TransformerXml.Read<SubscribeRequest>(subscribeRequestXml) ?? new SubscribeRequest();
        }

        public virtual UnsubscribeRequest CreateUnsubscribeRequestFromXml(string unsubscribeRequestXml)
        {
            return TransformerXml.Read<UnsubscribeRequest>(unsubscribeRequestXml) ?? new UnsubscribeRequest();
        }

        public virtual string CreateConnectResponseXml(ConnectResponse connectResponse)
        {
            return TransformerXml.Write("ConnectResponse", connectResponse);
        }

        public virtual string CreateDisconnectResponseXml(DisconnectResponse disconnectResponse)
        {
            return TransformerXml.Write("DisconnectResponse", disconnectResponse);
        }

        public virtual string CreateTransactionResponseXml(TransactionResponse transactionResponse)
        {
            return TransformerXml.Write("TransactionResponse", transactionResponse);
        }

        public virtual string CreateSubscribeResponseXml(SubscribeResponse subscribeResponse)
        {
            return TransformerXml.Write("SubscribeResponse", subscribeResponse);
        }

        public virtual string CreateUnsubscribeResponseXml(UnsubscribeResponse unsubscribeResponse)
        {
            return TransformerXml.Write("UnsubscribeResponse", unsubscribeResponse);
        }

        // the other direction: an FDT 2 client's requests to an FDT 1.2 communication channel and its answers

        public virtual string CreateConnectRequestXml(ConnectRequest connectRequest)
        {
            return TransformerXml.Write("ConnectRequest", connectRequest);
        }

        public virtual ConnectResponse CreateConnectResponseFromXml(string connectResponseXml)
        {
            return TransformerXml.Read<ConnectResponse>(connectResponseXml) ?? new ConnectResponse();
        }

        public virtual string CreateDisconnectRequestXml(DisconnectRequest disconnectRequest)
        {
            return TransformerXml.Write("DisconnectRequest", disconnectRequest);
        }

        public virtual DisconnectResponse CreateDisconnectResponseFromXml(string disconnectResponseXml)
        {
            return TransformerXml.Read<DisconnectResponse>(disconnectResponseXml) ?? new DisconnectResponse();
        }

        /// <summary>The transaction request of the connection with the given communication reference.</summary>
        public virtual string CreateTransactionRequestXml(TransactionRequest transactionRequest, Guid communicationReference)
        {
            return TransformerXml.Write("TransactionRequest", transactionRequest, new ConnectResponse { CommunicationReference = communicationReference });
        }

        public virtual TransactionResponse CreateTransactionResponseFromXml(string transactionResponseXml)
        {
            return TransformerXml.Read<TransactionResponse>(transactionResponseXml) ?? new TransactionResponse();
        }

        /// <summary>The response to a transaction request that got no answer data.</summary>
        public virtual TransactionResponse CreateEmptyTransactionResponse(TransactionRequest transactionRequest)
        {
            return new TransactionResponse { Id = transactionRequest.Id };
        }

        public virtual string CreateSubscribeRequestXml(SubscribeRequest subscribeRequest)
        {
            return TransformerXml.Write("SubscribeRequest", subscribeRequest);
        }

        public virtual SubscribeResponse CreateSubscribeResponseFromXml(string subscribeResponseXml)
        {
            return TransformerXml.Read<SubscribeResponse>(subscribeResponseXml) ?? new SubscribeResponse();
        }

        public virtual string CreateUnsubscribeRequestXml(UnsubscribeRequest unsubscribeRequest)
        {
            return TransformerXml.Write("UnsubscribeRequest", unsubscribeRequest);
        }

        public virtual UnsubscribeResponse CreateUnsubscribeResponseFromXml(string unsubscribeResponseXml)
        {
            return TransformerXml.Read<UnsubscribeResponse>(unsubscribeResponseXml) ?? new UnsubscribeResponse();
        }

        /// <summary>True when the channel answered with a communication error (see <see cref="CreateCommunicationErrorXmlForResponses"/>).</summary>
        public virtual bool IsCommunicationError(string responseXml)
        {
            return System.Xml.Linq.XElement.Parse(responseXml).Name.LocalName == "CommunicationError";
        }

        public virtual CommunicationError CreateCommunicationErrorFromXml(string communicationErrorXml)
        {
            return TransformerXml.Read<CommunicationError>(communicationErrorXml);
        }

        /// <summary>The abort of the connection whose communication reference FDT 1.2 reports.</summary>
        public virtual AbortMessage CreateOnAbortMessage(string communicationReference)
        {
            return new AbortMessage { CommunicationReference = new Guid(communicationReference) };
        }

        /// <summary>A response that reports a failed communication of the DTM with the given label.</summary>
        public virtual string CreateCommunicationErrorXmlForResponses(string systemGuiLabel)
        {
            return TransformerXml.Write("CommunicationError", new CommunicationError(CommunicationErrors.Other, systemGuiLabel));
        }
    }
}
