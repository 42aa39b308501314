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
    }
}
