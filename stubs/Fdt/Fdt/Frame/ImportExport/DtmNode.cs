// Stand-in for the FDT 2 common components: an exported DTM with its channels and children.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Frame.ImportExport
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmNode : FdtDatatype<DtmNode>
    {
        [DataMember]
        public Guid DtmSystemTag { get; set; }

        [DataMember]
        public string DtmSystemGuiLabel { get; set; }

        [DataMember]
        public FdtList<CommunicationChannelNode> ChannelNodes { get; set; }
        [DataMember]
        public string Address { get; set; }
    }
}
