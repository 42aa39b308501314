// Stand-in for the FDT 3 common components: description of a static function of a device type.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class StaticFunctionDescription : FdtDatatype<StaticFunctionDescription>
    {
        [DataMember]
        public int FunctionId { get; set; }

        [DataMember]
        public string Label { get; set; }

        [DataMember]
        public FdtList<FunctionArgumentDescription> InputParameters { get; set; }
    }
}
