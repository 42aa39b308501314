// Stand-in for the FDT 2 common components: the description of an argument of a static function; an argument that
// names a communication request must be supplied by the caller.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class StaticFunctionArgumentDescription : FunctionArgumentDescription
    {
        [DataMember]
        public string CommunicationRequest { get; set; }
    }
}
