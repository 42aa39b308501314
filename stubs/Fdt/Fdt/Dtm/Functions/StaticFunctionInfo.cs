// Stand-in for the FDT 2 common components: functions a DTM offers without an instance.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class StaticFunctionInfo : FdtDatatype<StaticFunctionInfo>
    {
        [DataMember]
        public FdtList<StaticFunctionDescription> StaticFunctionItems { get; set; }

        [DataMember]
        public DynamicClassReference StaticFunctionProviderRef { get; set; }
    }
}
