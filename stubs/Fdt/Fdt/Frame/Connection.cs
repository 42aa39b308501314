// Stand-in for the FDT 2 common components: a physical connection between two devices.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class Connection : FdtDatatype<Connection>
    {
    }
}
