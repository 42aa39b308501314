// Stand-in for the FDT 2 common components: a data subset stored in a file.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.Storage
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SubsetFile
    {
    }
}
