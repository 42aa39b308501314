// Stand-in for the FDT 2 common components (Fdt.Transformers): the manifest of an installed protocol transformer
// (a "*.transformer.manifest" file in the FDT registry's protocol folder): the protocol it serves and the assembly
// that holds its transformers.
using System;
using System.Runtime.Serialization;
using Fdt.Deployment;

namespace Fdt.Transformers
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class TransformerManifest : FdtDatatype<TransformerManifest>
    {
        [DataMember]
        public Guid ProtocolId { get; set; }

        [DataMember]
        public AssemblyInfo AssemblyInfo { get; set; }
    }
}
