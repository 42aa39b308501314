// Stand-in for the FDT common components: the manifest of an installed protocol (its assembly of protocol types).
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ProtocolManifest : FdtDatatype<ProtocolManifest>
    {
        [DataMember]
        public Guid ProtocolId { get; set; }

        [DataMember]
        public AssemblyInfo AssemblyInfo { get; set; }
    }
}
