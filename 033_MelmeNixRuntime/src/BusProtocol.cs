using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A communication protocol (FDT protocol id and its name).
    /// </summary>
    [Serializable]
    public sealed class BusProtocol : IEquatable<BusProtocol>
    {
        public BusProtocol(Guid protocolId, string name)
        {
            ProtocolId = protocolId;
            Name = name;
        }

        public Guid ProtocolId { get; private set; }

        public string Name { get; private set; }

        /// <summary>The protocol's name (as the FDT 2 runtime and its interop name it).</summary>
        public string ProtocolName => Name;

        /// <summary>Protocols are the same when their ids are.</summary>
        public bool Equals(BusProtocol other)
        {
            return other != null && other.ProtocolId == ProtocolId;
        }

        public override bool Equals(object obj)
        {
            return Equals(obj as BusProtocol);
        }

        public override int GetHashCode()
        {
            return ProtocolId.GetHashCode();
        }

        public override string ToString()
        {
            return string.IsNullOrEmpty(Name) ? GuidConverter.GuidToString(ProtocolId) : Name;
        }
    }
}
