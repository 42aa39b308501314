// Stand-in FDT 1.2 DTMs: the communication DTM (COM object of an FDT 1.2 communication DTM) of the bus SimBus1.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Ralronex.Fdt100;

namespace SimDtmFdt1
{
    /// <summary>
    /// The communication DTM "Simulated bus master (FDT 1.2)": one channel (<see cref="SimBus1Channel"/>) that offers
    /// the bus's protocols (SimBus1, SimBus) to the device DTMs below it. Its parameter is the bus's baud rate.
    /// </summary>
    [ComVisible(true)]
    [ProgId(ProgIdName)]
    [Guid("5E1B0501-7A3C-4D2B-9F61-51D0B0500010")]
    public class SimBusFdt1Dtm : SimFdt1Dtm, IDtmChannel
    {
        public const string ProgIdName = "SimDtmFdt1.BusMaster";
        public static readonly Guid BusMasterTypeId = new Guid("5E1B0501-7A3C-4D2B-9F61-51D0B0500011");

        private readonly SimBus1Channel channel;

        public SimBusFdt1Dtm()
        {
            channel = new SimBus1Channel(this);
        }

        public SimBus1Channel Channel
        {
            get { return channel; }
        }

        protected override Guid DeviceTypeId
        {
            get { return BusMasterTypeId; }
        }

        protected override string DeviceTypeName
        {
            get { return "Simulated bus master (FDT 1.2)"; }
        }

        protected override string Classification
        {
            get { return "communicationAdapter"; }
        }

        protected override string ProtocolSupport
        {
            get { return "supported"; }
        }

        protected override IEnumerable<KeyValuePair<string, string>> InitialParameters
        {
            get { return new Dictionary<string, string> { { "Tag", "SIM-BUS-1" }, { "BaudRate", "19200" } }; }
        }

        protected override IEnumerable<string> ChannelIds
        {
            get { return new[] { SimBus1Channel.ChannelId }; }
        }

        public IFdtChannelCollection GetChannels()
        {
            return new SimBus1Channels(channel);
        }

        public override string GetFunctions(string operationState)
        {
            return FunctionsXml(null);
        }

        public override bool InvokeFunctionRequest(string invokeId, string functionCall)
        {
            return false;
        }
    }
}
