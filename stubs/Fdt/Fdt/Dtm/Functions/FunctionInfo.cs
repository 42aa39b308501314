// Stand-in for the FDT 2 common components: the function menu of a DTM.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class FunctionInfo : FdtDatatype<FunctionInfo>
    {
        [DataMember]
        public FdtList<FunctionItem> FunctionItems { get; set; }

        [DataMember]
        public int? DefaultFunctionId { get; set; }
    }
}
