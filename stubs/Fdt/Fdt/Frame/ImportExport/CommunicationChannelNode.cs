// Stand-in for the FDT 2 common components: an exported communication channel with its child DTMs.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Frame.ImportExport
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class CommunicationChannelNode : FdtDatatype<CommunicationChannelNode>
    {
        public CommunicationChannelNode()
        {
        }

        public CommunicationChannelNode(string id, string label)
        {
            Id = id;
            Label = label;
        }

        [DataMember]
        public string Id { get; set; }

        [DataMember]
        public string Label { get; set; }

        [DataMember]
        public FdtList<DtmNode> ChildDtmNodes { get; set; }
    }
}
