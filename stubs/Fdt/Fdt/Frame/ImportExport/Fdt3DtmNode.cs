// Stand-in for the FDT 3 common components: an FDT 3 DTM in an import/export topology (its DTM, active type, address
// and, when exported with data, its dataset).
using System;
using System.Runtime.Serialization;
using Fdt.Dtm;

namespace Fdt.Frame.ImportExport
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class Fdt3DtmNode : DtmNode
    {
        [DataMember]
        public DtmInfo DtmInfo { get; set; }

        [DataMember]
        public TypeInfo ActiveType { get; set; }

        [DataMember]
        public string Address { get; set; }

        [DataMember]
        public ImportExportDataset ImportExportDataset { get; set; }
    }
}
