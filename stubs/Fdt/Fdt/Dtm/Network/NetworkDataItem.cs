// Stand-in for the FDT 3 common components: a network data item of a DTM (base of the network data of a protocol).
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Network
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    [KnownType(typeof(NetworkData))]
    public class NetworkDataItem : FdtDatatype<NetworkDataItem>
    {
        /// <summary>The id of the item (unique within the DTM's network data of a protocol).</summary>
        [DataMember]
        public int Id { get; set; }
    }
}
