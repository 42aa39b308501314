// Stand-in for the FDT 2 common components (Fdt.Transformers): the protocol transformer between the FDT 1.2
// communication XML (connect, transaction, subscribe, disconnect) and the FDT 2 communication data types.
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

        /// <summary>A response that reports a failed communication of the DTM with the given label.</summary>
        public string CreateCommunicationErrorXmlForResponses(string systemGuiLabel)
        {
            return TransformerXml.Write("CommunicationError", new CommunicationError { ErrorDescriptor = systemGuiLabel });
        }
    }
}
