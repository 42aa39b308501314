using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;
using Fdt.Transformers;
using MelmeNix.DtmRuntime.Fdt2;
using MelmeNix.Runtime;
using Ralronex.Fdt100;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt1.Tests
{
    /// <summary>
    /// The FDT2-from-1 interop (026), loaded by name as the FDT 2 runtime loads it: the channel of an FDT 1.2
    /// communication DTM offered to FDT 2 clients. The FDT 1.2 DTM (a COM object) and the protocol transformers
    /// (installed components) are stand-ins here.
    /// </summary>
    [Collection(Fdt1RuntimeCollection.Name)]
    public class InteropFdt2From1Tests
    {
        private static readonly Guid ProtocolId = new Guid("036D1690-387B-11D4-86E1-00E0987270B9");

        private readonly Fdt1RuntimeFixture fixture;

        public InteropFdt2From1Tests(Fdt1RuntimeFixture fixture)
        {
            this.fixture = fixture;
            if (!fixture.Aspects.IocContainer.IsRegistered<IFdtTransformerManager>())
            {
                fixture.Aspects.IocContainer.RegisterInstance<IFdtTransformerManager>(new StandInTransformerManager());
            }
        }

        [Fact]
        public void Fdt2Client_ConnectsTransactsAndDisconnectsThroughTheFdt1Channel()
        {
            var channel = new StandInFdt1Channel();
            var factory = (IDtmInteropFactoryFdt2)Activator.CreateInstance(Type.GetType("DtmInteropFactoryFdt2From1, MelmeNix.DtmInterop.Fdt2From1", true));
            factory.Initialize(fixture.Aspects);
            ICommunicationChannelProxy proxy = factory.Adapt(channel, Guid.Empty);
            ICommunication communication = proxy.Communication;

            ConnectResponse connected = communication.EndConnect(
                communication.BeginConnect(new ConnectRequest { ProtocolId = ProtocolId }, message => { }, null, null, null));
            FdtList<TransactionResponse> responses = communication.EndCommunicationRequest(communication.BeginCommunicationRequest(
                new FdtList<TransactionRequest> { new TransactionRequest { Id = "read", Data = new byte[] { 1, 2, 3 } } },
                connected.CommunicationReference, null, null, null));
            communication.EndDisconnect(communication.BeginDisconnect(
                new DisconnectRequest { CommunicationReference = connected.CommunicationReference }, null, null, null));

            Assert.Equal(channel.CommunicationReference, connected.CommunicationReference);
            TransactionResponse response = Assert.Single(responses);
            Assert.Null(response.ErrorInformation?.ErrorDescriptor);
            Assert.Equal("read", response.Id);
            Assert.Equal(new byte[] { 3, 2, 1 }, response.Data);
            Assert.Equal(new[] { "connect", "transaction", "disconnect" }, channel.Calls);
        }

        /// <summary>The protocol transformers (installed components): the protocol-neutral stand-ins.</summary>
        private sealed class StandInTransformerManager : IFdtTransformerManager
        {
            public IReadOnlyCollection<BusProtocol> SupportedProtocols => new List<BusProtocol>();

            public DtmParameterSchemaTransformer GetDtmParameterSchemaTransformer(Guid protocolId) => new DtmParameterSchemaTransformer(protocolId);

            public FdtChannelParameterSchemaTransformer GetFdtChannelParameterSchemaTransformer(Guid protocolId) => new FdtChannelParameterSchemaTransformer();

            public FdtCommunicationSchemaTransformer GetFdtCommunicationSchemaTransformer(Guid protocolId) => new FdtCommunicationSchemaTransformer();

            public bool IsSameTransformer(Guid protocolA, Guid protocolB) => true;

            public TypeInfo CreateDeviceTypeInfo(string deviceTypeInfoXml) => null;
        }

        /// <summary>
        /// The channel of an FDT 1.2 communication DTM (a COM object): answers each request at once through the callback
        /// the connect handed in; a transaction's answer is its request data reversed.
        /// </summary>
        private sealed class StandInFdt1Channel : ICommChannelContainerFdt1, IFdtCommunication
        {
            private readonly FdtCommunicationSchemaTransformer transformer = new FdtCommunicationSchemaTransformer();
            private IFdtCommunicationEvents events;

            public event CommChannelContainerDisposed Disposed;

            public Guid CommunicationReference { get; } = Guid.NewGuid();

            public List<string> Calls { get; } = new List<string>();

            public IFdtCommunication Fdt1CommunicationChannel => this;

            public string DtmId => "modem";

            public string DtmSystemGuiLabel => "HART modem";

            public bool HasSupportedProtocol => true;

            public IReadOnlyCollection<BusProtocol> SupportedProtocols => new List<BusProtocol>();

            public bool ConnectRequest(IFdtCommunicationEvents callBack, string invokeId, string protocolId, string fieldbusFrame)
            {
                Calls.Add("connect");
                events = callBack;
                events.OnConnectResponse(invokeId, transformer.CreateConnectResponseXml(new ConnectResponse { CommunicationReference = CommunicationReference }));
                return true;
            }

            public bool TransactionRequest(string invokeId, string fieldbusFrame)
            {
                Calls.Add("transaction");
                TransactionRequest request = transformer.CreateTransactionRequestFromXml(fieldbusFrame);
                events.OnTransactionResponse(invokeId, transformer.CreateTransactionResponseXml(new TransactionResponse { Data = request.Data.Reverse().ToArray() }));
                return true;
            }

            public bool DisconnectRequest(string invokeId, string fieldbusFrame)
            {
                Calls.Add("disconnect");
                events.OnDisconnectResponse(invokeId, transformer.CreateDisconnectResponseXml(new DisconnectResponse()));
                return true;
            }

            public void Abort(string fieldbusFrame)
            {
            }

            public string GetSupportedProtocols() => string.Empty;

            public bool SequenceBegin(string fieldbusFrame) => true;

            public bool SequenceEnd(string fieldbusFrame) => true;

            public bool SequenceStart(string fieldbusFrame) => true;

            public bool ValidateAddChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor) => true;

            public bool ValidateRemoveChild(Guid dtmSystemTag) => true;

            public bool ValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor) => true;

            public void OnChildAdded(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
            {
            }

            public void OnChildRemoved(Guid dtmSystemTag)
            {
            }

            public void OnChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
            {
            }

            public void Dispose()
            {
                Disposed?.Invoke(this);
            }
        }
    }
}
