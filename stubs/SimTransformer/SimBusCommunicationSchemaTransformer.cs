// Stand-in protocol transformer: SimBus/SimBus1 FDT 1.2 communication XML to FDT 2 communication data types and back.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using Fdt.Communication;
using Fdt.Transformers;
using SimDtmFdt2;

namespace SimTransformer
{
    /// <summary>
    /// Reads the FDT 1.2 requests of a SimBus1 child into FDT 2 requests (a connect names the device's bus address,
    /// a transaction carries the telegram as UTF-8 data) and writes FDT 2 answers as SimBus1 responses; the other way
    /// it writes an FDT 2 child's requests as SimBus1 XML for an FDT 1.2 channel and reads its responses.
    /// </summary>
    public class SimBusCommunicationSchemaTransformer : FdtCommunicationSchemaTransformer
    {
        // FDT 1.2 child to FDT 2 channel

        public override ConnectRequest CreateConnectRequestFromXml(string connectRequestXml, string systemGuiLabel, string communicationChannelId, List<Guid> supportedProtocolIds)
        {
            return new SimBusConnectRequest
            {
                ProtocolId = supportedProtocolIds != null && supportedProtocolIds.Any() ? supportedProtocolIds.First() : SimBusProtocols.SimBus,
                Address = (string)SimBusProtocols.Element(connectRequestXml).Attribute("busAddress")
            };
        }

        public override DisconnectRequest CreateDisconnectRequestFromXml(string disconnectRequestXml)
        {
            return new DisconnectRequest { CommunicationReference = Reference(SimBusProtocols.Element(disconnectRequestXml)) };
        }

        public override TransactionRequest CreateTransactionRequestFromXml(string transactionRequestXml)
        {
            return new TransactionRequest { Data = Encoding.UTF8.GetBytes((string)SimBusProtocols.Element(transactionRequestXml).Attribute("data") ?? string.Empty) };
        }

        public override string CreateConnectResponseXml(ConnectResponse connectResponse)
        {
            return SimBusProtocols.Xml("ConnectResponse", "communicationReference", SimBusProtocols.Reference(connectResponse.CommunicationReference));
        }

        public override string CreateDisconnectResponseXml(DisconnectResponse disconnectResponse)
        {
            return SimBusProtocols.Xml("DisconnectResponse");
        }

        public override string CreateTransactionResponseXml(TransactionResponse transactionResponse)
        {
            return SimBusProtocols.Xml("TransactionResponse",
                "communicationReference", transactionResponse.CommunicationReference == Guid.Empty ? null : SimBusProtocols.Reference(transactionResponse.CommunicationReference),
                "data", transactionResponse.Data == null ? null : Encoding.UTF8.GetString(transactionResponse.Data));
        }

        public override string CreateCommunicationErrorXmlForResponses(string systemGuiLabel)
        {
            return SimBusProtocols.Xml("CommunicationError", "description", "Communication of " + systemGuiLabel + " failed.");
        }

        // FDT 2 child to FDT 1.2 channel

        public override string CreateConnectRequestXml(ConnectRequest connectRequest)
        {
            return SimBusProtocols.Xml("ConnectRequest", "busAddress", (connectRequest as SimBusConnectRequest)?.Address);
        }

        public override ConnectResponse CreateConnectResponseFromXml(string connectResponseXml)
        {
            return new ConnectResponse { CommunicationReference = Reference(SimBusProtocols.Element(connectResponseXml)) };
        }

        public override string CreateDisconnectRequestXml(DisconnectRequest disconnectRequest)
        {
            return SimBusProtocols.Xml("DisconnectRequest", "communicationReference", SimBusProtocols.Reference(disconnectRequest.CommunicationReference));
        }

        public override DisconnectResponse CreateDisconnectResponseFromXml(string disconnectResponseXml)
        {
            return new DisconnectResponse();
        }

        public override string CreateTransactionRequestXml(TransactionRequest transactionRequest, Guid communicationReference)
        {
            return SimBusProtocols.Xml("TransactionRequest", "communicationReference", SimBusProtocols.Reference(communicationReference),
                "data", Encoding.UTF8.GetString(transactionRequest.Data ?? new byte[0]));
        }

        public override TransactionResponse CreateTransactionResponseFromXml(string transactionResponseXml)
        {
            XElement response = SimBusProtocols.Element(transactionResponseXml);
            return new TransactionResponse { CommunicationReference = Reference(response), Data = Encoding.UTF8.GetBytes((string)response.Attribute("data") ?? string.Empty) };
        }

        public override bool IsCommunicationError(string responseXml)
        {
            return SimBusProtocols.Element(responseXml).Name.LocalName == "CommunicationError";
        }

        public override CommunicationError CreateCommunicationErrorFromXml(string communicationErrorXml)
        {
            return new CommunicationError { Error = CommunicationErrors.Other, ErrorDescriptor = (string)SimBusProtocols.Element(communicationErrorXml).Attribute("description") };
        }

        private static Guid Reference(XElement element)
        {
            var reference = (string)element.Attribute("communicationReference");
            return reference == null ? Guid.Empty : new Guid(reference);
        }
    }
}
