// Stand-in for the FDT 2 common components: description of a DTM's network data.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Network
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class NetworkDataInfo : FdtDatatype<NetworkDataInfo>
    {
        /// <summary>FDT 3: the network data items of the protocol.</summary>
        [DataMember]
        public FdtList<NetworkDataItem> NetworkDataItems { get; set; }
    }
}
