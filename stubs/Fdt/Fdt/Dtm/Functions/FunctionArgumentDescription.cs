// Stand-in for the FDT 3 common components: description of an argument of a function.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class FunctionArgumentDescription : FdtDatatype<FunctionArgumentDescription>
    {
        [DataMember]
        public int Id { get; set; }

        [DataMember]
        public string Label { get; set; }

        [DataMember]
        public bool IsOptional { get; set; }

        [DataMember]
        public string DefaultValue { get; set; }
    }
}
