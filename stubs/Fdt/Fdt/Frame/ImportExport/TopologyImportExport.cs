// Stand-in for the FDT 2 common components: an exported (part of a) topology.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Frame.ImportExport
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class TopologyImportExport : FdtDatatype<TopologyImportExport>
    {
        [DataMember]
        public SourceInfo SourceInfo { get; set; }

        [DataMember]
        public FdtList<DtmNode> DtmNodes { get; set; }
    }
}
