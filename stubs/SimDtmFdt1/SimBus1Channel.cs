// Stand-in FDT 1.2 DTMs: the communication channel (IFdtChannel, IFdtCommunication) of the communication DTM.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using Ralronex.Fdt100;

namespace SimDtmFdt1
{
    /// <summary>
    /// The channel "SimBus1" of the communication DTM. A connect names a bus address and gives a communication
    /// reference; a transaction on it hands its telegram to the device at that address on the connect's protocol (see
    /// <see cref="SimBus1"/>) and answers with the device's answer; a disconnect ends it. Each answer goes to the
    /// connect's callback (IFdtCommunicationEvents) before the request returns. Without a connection, or for an unknown
    /// reference or address, the answer is a CommunicationError.
    /// Its sub-topology keeps the DTMs below it: a DTM may be added once and removed when it is there; no bus scan.
    /// </summary>
    public sealed class SimBus1Channel : IFdtChannel, IFdtCommunication, IFdtChannelSubTopology
    {
        public const string ChannelId = "SimBus1";
        private const string ChannelNamespace = "x-schema:FDTSimBus1ChannelParameterSchema.xml";
        public const string ProtocolDescriptionNamespace = "http://www.hartcomm.org/Schemas/FDT/Protocol/Description";

        private readonly SimBusFdt1Dtm dtm;
        private readonly Dictionary<string, KeyValuePair<Func<string, string>, IFdtCommunicationEvents>> connections = new Dictionary<string, KeyValuePair<Func<string, string>, IFdtCommunicationEvents>>();
        private readonly HashSet<string> children = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        public SimBus1Channel(SimBusFdt1Dtm dtm)
        {
            this.dtm = dtm;
        }

        /// <summary>The telegrams the channel handed to devices, as "address: telegram".</summary>
        public List<string> Telegrams { get; } = new List<string>();

        // IFdtChannel

        public string GetChannelPath()
        {
            return ChannelId;
        }

        public string GetChannelParameters(string parameterPath, string protocolId)
        {
            XNamespace fdt = ChannelNamespace;
            return new XElement(fdt + "FDT", new XElement(fdt + "ChannelParameters", new XAttribute("channelId", ChannelId), new XAttribute("protocolId", SimBus1.ProtocolId.ToString("B").ToUpperInvariant()), new XAttribute("baudRate", dtm.Get("BaudRate") ?? string.Empty)))
                .ToString(SaveOptions.DisableFormatting);
        }

        public bool SetChannelParameters(string parameterPath, string protocolId, string xmlDocument)
        {
            var baudRate = (string)XElement.Parse(xmlDocument).Element(XName.Get("ChannelParameters", ChannelNamespace))?.Attribute("baudRate");
            if (baudRate != null)
            {
                dtm.Set("BaudRate", baudRate);
            }
            return baudRate != null;
        }

        // IFdtCommunication

        /// <summary>The bus's protocols as protocol description references (BusCategories/ProtDescriptionRef id, name).</summary>
        public string GetSupportedProtocols()
        {
            XNamespace description = ProtocolDescriptionNamespace;
            return new XElement(description + "BusCategories", SimBus1.Protocols.Select(p => new XElement(description + "ProtDescriptionRef",
                new XAttribute("id", p.Key.ToString("B").ToUpperInvariant()), new XAttribute("name", p.Value))))
                .ToString(SaveOptions.DisableFormatting);
        }

        public bool ConnectRequest(IFdtCommunicationEvents callBack, string invokeId, string protocolId, string fieldbusFrame)
        {
            int address;
            if (!int.TryParse(SimBus1.Attribute(fieldbusFrame, "busAddress"), NumberStyles.Integer, CultureInfo.InvariantCulture, out address))
            {
                callBack.OnConnectResponse(invokeId, SimBus1.Xml("CommunicationError", "description", "no bus address"));
                return true;
            }
            Guid protocol;
            var device = SimBus1.Device(Guid.TryParse(protocolId, out protocol) ? protocol : SimBus1.ProtocolId, address);
            if (device == null)
            {
                callBack.OnConnectResponse(invokeId, SimBus1.Xml("CommunicationError", "description", "no device at bus address " + address));
                return true;
            }
            var reference = Guid.NewGuid().ToString("B");
            lock (connections)
            {
                connections.Add(reference, new KeyValuePair<Func<string, string>, IFdtCommunicationEvents>(telegram =>
                {
                    lock (Telegrams)
                    {
                        Telegrams.Add(address + ": " + telegram);
                    }
                    return device(telegram);
                }, callBack));
            }
            callBack.OnConnectResponse(invokeId, SimBus1.Xml("ConnectResponse", "communicationReference", reference, "busAddress", address));
            return true;
        }

        public bool TransactionRequest(string invokeId, string fieldbusFrame)
        {
            KeyValuePair<Func<string, string>, IFdtCommunicationEvents> connection;
            var reference = SimBus1.Attribute(fieldbusFrame, "communicationReference");
            if (!TryGet(reference, out connection))
            {
                return false;
            }
            var telegram = SimBus1.Attribute(fieldbusFrame, "data") ?? string.Empty;
            connection.Value.OnTransactionResponse(invokeId, SimBus1.Xml("TransactionResponse", "communicationReference", reference, "data", connection.Key(telegram)));
            return true;
        }

        public bool DisconnectRequest(string invokeId, string fieldbusFrame)
        {
            KeyValuePair<Func<string, string>, IFdtCommunicationEvents> connection;
            var reference = SimBus1.Attribute(fieldbusFrame, "communicationReference");
            if (!TryGet(reference, out connection))
            {
                return false;
            }
            lock (connections)
            {
                connections.Remove(reference);
            }
            connection.Value.OnDisconnectResponse(invokeId, SimBus1.Xml("DisconnectResponse", "communicationReference", reference));
            return true;
        }

        public void Abort(string fieldbusFrame)
        {
            KeyValuePair<Func<string, string>, IFdtCommunicationEvents> connection;
            var reference = SimBus1.Attribute(fieldbusFrame, "communicationReference");
            if (TryGet(reference, out connection))
            {
                lock (connections)
                {
                    connections.Remove(reference);
                }
                connection.Value.OnAbort(reference);
            }
        }

        /// <summary>
        /// In FDT 1.2, SequenceBegin, SequenceStart and SequenceEnd let a DTM define a sequence of
        /// transactions and then have it run; this stub offers no sequences, and all three always
        /// return false whatever frame they get.
        /// </summary>
        public bool SequenceBegin(string fieldbusFrame)
        {
            return false;
        }

        public bool SequenceEnd(string fieldbusFrame)
        {
            return false;
        }

        public bool SequenceStart(string fieldbusFrame)
        {
            return false;
        }

        // IFdtChannelSubTopology

        public bool ValidateAddChild(string childSystemTag)
        {
            lock (children)
            {
                return !children.Contains(childSystemTag);
            }
        }

        public bool ValidateRemoveChild(string childSystemTag)
        {
            lock (children)
            {
                return children.Contains(childSystemTag);
            }
        }

        public void OnAddChild(string childSystemTag)
        {
            lock (children)
            {
                children.Add(childSystemTag);
            }
        }

        public void OnRemoveChild(string childSystemTag)
        {
            lock (children)
            {
                children.Remove(childSystemTag);
            }
        }

        /// <summary>
        /// IFdtChannelSubTopology.ScanRequest asks a channel to scan its bus for devices; this stub
        /// never scans and always returns false, so no scan result follows.
        /// </summary>
        public bool ScanRequest(string invokeId)
        {
            return false;
        }

        private bool TryGet(string reference, out KeyValuePair<Func<string, string>, IFdtCommunicationEvents> connection)
        {
            lock (connections)
            {
                connection = default(KeyValuePair<Func<string, string>, IFdtCommunicationEvents>);
                return reference != null && connections.TryGetValue(reference, out connection);
            }
        }
    }
}
