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
            AssignedProtocol = Required,

            // FDT 3 names: a master category is a protocol the DTM offers devices below it (its channels support it),
            // a slave category one it needs from the DTM above it
            Master = Supported,
            Slave = Required,
            BusProtocol,
            FieldBusOrManufacturerSpecific,

            // FDT 1.2 bus category kinds (xsi:type of a BusCategory)
            Regular,
            Undefined,

            // FDT 2 names: a client category is a protocol the DTM supports (offers to devices below it), a host
            // category one it requires; a preferred one is chosen among the required protocols
            Client = Supported,
            Host = Required,
            Preferred,

            // the HART physical layers the FDT1-from-2 interop tells apart (analog FSK, digital)
            Analog,
            Digital,

            // a protocol of a fieldbus channel
            Fieldbus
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
