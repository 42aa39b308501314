// Stand-in for the FDT 2 common components: a change of a data subset.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Frame.Storage
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DataSubsetInfo : FdtDatatype<DataSubsetInfo>
    {
    }
}
