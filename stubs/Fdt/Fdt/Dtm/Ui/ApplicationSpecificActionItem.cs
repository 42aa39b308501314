// Stand-in for the FDT 2 common components: one application specific action of a DTM user interface.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Ui
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ApplicationSpecificActionItem : FdtDatatype<ApplicationSpecificActionItem>
    {
        [DataMember]
        public int ActionId { get; set; }

        [DataMember]
        public string Label { get; set; }

        [DataMember]
        public bool Enabled { get; set; }
    }
}
