// Stand-in for the FDT 2 common components: a physical layer of a protocol.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm.Network
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class PhysicalLayer : FdtDatatype<PhysicalLayer>
    {
        public PhysicalLayer()
        {
        }

        public PhysicalLayer(Guid id, string name)
        {
            Id = id;
            Name = name;
        }

        [DataMember]
        public Guid Id { get; set; }

        [DataMember]
        public string Name { get; set; }

        /// <summary>The physical layer of a protocol that names none.</summary>
        public static PhysicalLayer CreateUnknownPhysicalLayer()
        {
            return new PhysicalLayer(Guid.Empty, "Unknown");
        }
    }
}
