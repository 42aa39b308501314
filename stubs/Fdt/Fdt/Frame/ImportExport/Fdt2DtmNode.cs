// Stand-in for the FDT 2 common components: an FDT 2 DTM in an import/export topology (its DTM, active type, address
// and, when exported with data, its dataset).
using System;
using System.Runtime.Serialization;
using Fdt.Dtm;

namespace Fdt.Frame.ImportExport
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class Fdt2DtmNode : DtmNode
    {
        [DataMember]
        public Fdt2.Fdt2DtmInfo DtmInfo { get; set; }

        [DataMember]
        public TypeInfo ActiveType { get; set; }

        [DataMember]
        public string Address { get; set; }

        [DataMember]
        public ImportExportDataset ImportExportDataset { get; set; }
    }
}
