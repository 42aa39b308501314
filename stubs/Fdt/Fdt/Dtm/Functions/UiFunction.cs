// Stand-in for the FDT 2 common components: a DTM function that opens a user interface.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class UiFunction : ExecutableFunction
    {

        [DataMember]
        public FdtList<FunctionArgumentDescription> Parameters { get; set; }
    }
}
