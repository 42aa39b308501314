// Stand-in for the FDT 2 common components: topology nodes changed by cloning a DTM.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ChangedTopologyNodes : FdtDatatype<ChangedTopologyNodes>
    {
    }
}
