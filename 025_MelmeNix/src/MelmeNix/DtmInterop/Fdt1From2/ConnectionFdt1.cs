using System;
using Ralronex.Fdt100;
using Fdt.Communication;
using Fdt.Transformers;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>
    /// One connection an FDT 1.2 DTM opened through the FDT1-from-2 communication: the DTM's callback
    /// (IFdtCommunicationEvents), the protocol's communication transformer and the FDT 2 communication reference the
    /// connection got. (The newer form of 023's Fdt1Connection.)
    /// </summary>
    internal class ConnectionFdt1
    {
        private IFdtCommunicationEvents communicationEvents;

        public ConnectionFdt1(IFdtCommunicationEvents communicationEvents, FdtCommunicationSchemaTransformer transformer)
        {
            this.communicationEvents = communicationEvents;
            Transformer = transformer;
            Fdt1SubscriptionInvokeId = string.Empty;
        }

        public FdtCommunicationSchemaTransformer Transformer { get; private set; }

        /// <summary>The FDT 2 communication reference (empty until the connect response arrived).</summary>
        public Guid CommunicationReference { get; private set; }

        /// <summary>The invoke id of the FDT 1.2 subscription of this connection (empty without one).</summary>
        public string Fdt1SubscriptionInvokeId { get; set; }

        public virtual bool IsMatch(Guid communicationReference)
        {
            return communicationReference == CommunicationReference;
        }

        /// <summary>The FDT 2 transaction request of an FDT 1.2 one, with the reference it is sent under.</summary>
        public virtual TransactionRequest ProcessRequest(string xmlRequest, TransactionRequest transactionRequest, out Guid communicationReference)
        {
            communicationReference = CommunicationReference;
            return transactionRequest;
        }

        /// <summary>The FDT 1.2 response XML of an FDT 2 transaction response.</summary>
        public virtual string ProcessResponse(TransactionResponse transactionResponse, string xmlResponse)
        {
            return xmlResponse;
        }

        public DisconnectRequest CreateDisconnectRequest()
        {
            return new DisconnectRequest { CommunicationReference = CommunicationReference };
        }

        public void ConnectResponse(string invokeId, string responseXml, ConnectResponse connectResponse)
        {
            // Stored before notifying the DTM, so a match check made during the callback already sees the reference.
            if (connectResponse != null)
            {
                CommunicationReference = connectResponse.CommunicationReference;
            }

            communicationEvents.OnConnectResponse(invokeId, responseXml);
        }

        public void TransactionResponse(string invokeId, string responseXml)
        {
            communicationEvents.OnTransactionResponse(invokeId, responseXml);
        }

        public void DisconnectResponse(string invokeId, string responseXml)
        {
            communicationEvents.OnDisconnectResponse(invokeId, responseXml);
        }

        public void OnAbort(string communicationReference)
        {
            communicationEvents.OnAbort(communicationReference);
        }

        public void ReleaseConnection()
        {
            ComObjectHelper.ReleaseComObject(communicationEvents);
            communicationEvents = null;
        }
    }
}
