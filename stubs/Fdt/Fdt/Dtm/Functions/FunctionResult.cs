// Stand-in for the FDT 2 common components: result of a DTM function.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class FunctionResult : FdtDatatype<FunctionResult>
    {
        [DataMember]
        public FdtList<FunctionArgument> ResultParameters { get; set; }
    }
}
