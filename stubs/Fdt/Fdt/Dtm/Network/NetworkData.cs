// Stand-in for the FDT 2 common components: network data written to a DTM.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Network
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class NetworkData : NetworkDataItem
    {
    }
}
