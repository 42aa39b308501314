using System;
using System.Collections.Generic;
using System.Linq;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A communication channel of a DTM (or of the environment): its id, label and the protocols it supports.
    /// </summary>
    [Serializable]
    public sealed class CommChannelInfo
    {
        public CommChannelInfo(string id, IEnumerable<BusProtocol> supportedProtocols)
            : this(id, id, supportedProtocols)
        {
        }

        public CommChannelInfo(string id, string label, IEnumerable<BusProtocol> supportedProtocols)
        {
            Id = id;
            Label = label;
            SupportedProtocols = (supportedProtocols ?? Enumerable.Empty<BusProtocol>()).ToList().AsReadOnly();
        }

        public string Id { get; private set; }

        public string Label { get; private set; }

        public IReadOnlyCollection<BusProtocol> SupportedProtocols { get; set; }

        /// <summary>The channel as a node of a topology export.</summary>
        public Fdt.Frame.ImportExport.CommunicationChannelNode Export()
        {
            return new Fdt.Frame.ImportExport.CommunicationChannelNode(Id, Label);
        }
    }
}
