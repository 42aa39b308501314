// Stand-in for the FDT 2 common components: an exported FDT 1.2 DTM (its data is kept as FDT 1.2 XML).
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.ImportExport
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class Fdt1DtmNode : DtmNode
    {
        /// <summary>The FDT 1.2 DTM's type information (its DTM information XML).</summary>
        [DataMember]
        public string DtmInfoXml { get; set; }
        /// <summary>The DTM's data set (exported XML).</summary>
        [DataMember]
        public string Dataset { get; set; }
    }
}
