// Stand-in for the FDT 2 common components: a protocol (bus category) a device supports or requires.
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class BusCategory : FdtDatatype<BusCategory>
    {
        public enum CategoryType
        {
            Required,
            Supported,
            RequiredCommunicator,
            SupportedCommunicator,
            Any,
            Protocol = Supported,
            AssignedProtocol = Required
        }

        public BusCategory()
        {
        }

        public BusCategory(Guid protocolId, CategoryType communicationType)
        {
            ProtocolId = protocolId;
            CommunicationType = communicationType;
        }

        public BusCategory(Guid protocolId, string name, CategoryType communicationType)
            : this(protocolId, communicationType)
        {
            Name = name;
        }

        [DataMember]
        public Guid ProtocolId { get; set; }

        [DataMember]
        public string Name { get; set; }

        /// <summary>The name of the protocol (the same as <see cref="Name"/>).</summary>
        public string ProtocolName
        {
            get { return Name; }
            set { Name = value; }
        }

        [DataMember]
        public CategoryType CommunicationType { get; set; }

        public override string ToString()
        {
            return ProtocolId.ToString("B") + " " + CommunicationType;
        }
    }
}
