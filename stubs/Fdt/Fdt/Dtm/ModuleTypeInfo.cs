// Stand-in for the FDT 2 common components: type information of a module DTM.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ModuleTypeInfo : TypeInfo
    {
        [DataMember]
        public FdtList<DeviceClassification> ModuleClassifications { get; set; }
    }
}
