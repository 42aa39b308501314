// Stand-in for the FDT 2 common components: result of a data comparison.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Comparison
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ComparisonResult : FdtDatatype<ComparisonResult>
    {
        [DataMember]
        public bool IsEqual { get; set; }
    }
}
