// Stand-in for the FDT common components: a function that the DTM executes on command.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class CommandFunction : ExecutableFunction
    {
        [DataMember]
        public FdtList<FunctionArgumentDescription> InputArguments { get; set; }
    }
}
