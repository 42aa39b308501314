// Stand-in for the FDT 2 common components: a parameter value as an audit trail entry records it.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.AuditTrail
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ParameterDescription : FdtDatatype<ParameterDescription>
    {
        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public string Descriptor { get; set; }

        [DataMember]
        public string Value { get; set; }

        [DataMember]
        public string Unit { get; set; }
    }
}
