// Stand-in for the FDT 2 common components: one standard action of a DTM user interface.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Ui
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class StandardActionItem : FdtDatatype<StandardActionItem>
    {
        [DataMember]
        public StandardActionId ActionId { get; set; }

        [DataMember]
        public bool Enabled { get; set; }
    }
}
