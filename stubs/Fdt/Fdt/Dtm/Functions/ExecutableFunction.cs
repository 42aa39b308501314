// Stand-in for the FDT 2 common components: a DTM function that runs a command.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ExecutableFunction : FunctionItem
    {
        [DataMember]
        public int FunctionId { get; set; }
        [DataMember]
        public ApplicationId? ApplicationId { get; set; }
    }
}
