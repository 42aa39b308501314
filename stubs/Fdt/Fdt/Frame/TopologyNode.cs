// Stand-in for the FDT 2 common components: a DTM in the topology as an FDT 2 DTM sees it.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Frame
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class TopologyNode : FdtDatatype<TopologyNode>
    {
        public TopologyNode()
        {
        }

        public TopologyNode(Guid dtmSystemTag, string systemGuiLabel, Fdt.Dtm.TypeInfo typeInfo, Fdt.Communication.ChannelReference channelReference)
        {
            DtmSystemTag = dtmSystemTag;
            SystemGuiLabel = systemGuiLabel;
            TypeInfo = typeInfo;
            ChannelReference = channelReference;
        }

        [DataMember]
        public Guid DtmSystemTag { get; set; }

        [DataMember]
        public string SystemGuiLabel { get; set; }

        [DataMember]
        public Fdt.Dtm.TypeInfo TypeInfo { get; set; }

        [DataMember]
        public Fdt.Communication.ChannelReference ChannelReference { get; set; }

        /// <summary>Nodes are the same DTM when their system tags are.</summary>
        public override bool Equals(object obj)
        {
            var other = obj as TopologyNode;
            return other != null && other.DtmSystemTag == DtmSystemTag;
        }

        public override int GetHashCode()
        {
            return DtmSystemTag.GetHashCode();
        }

        /// <summary>FDT 3 name of <see cref="SystemGuiLabel"/>.</summary>
        public string DtmSystemGuiLabel
        {
            get { return SystemGuiLabel; }
            set { SystemGuiLabel = value; }
        }

        /// <summary>FDT 3 name of <see cref="TypeInfo"/>.</summary>
        public Fdt.Dtm.TypeInfo DtmType
        {
            get { return TypeInfo; }
            set { TypeInfo = value; }
        }

        /// <summary>FDT 3 name of <see cref="ChannelReference"/> (the parent's channel).</summary>
        public Fdt.Communication.ChannelReference ParentInfo
        {
            get { return ChannelReference; }
            set { ChannelReference = value; }
        }
    }
}
