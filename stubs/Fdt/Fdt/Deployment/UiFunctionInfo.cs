// Stand-in for the FDT 2 common components: a user interface function named in a DTM's UI manifest.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    [KnownType(typeof(UiControlFunctionInfo))]
    [KnownType(typeof(UiAppFunctionInfo))]
    [KnownType(typeof(UiCommandFunctionInfo))]
    public abstract class UiFunctionInfo : FdtDatatype<UiFunctionInfo>
    {
        [DataMember]
        public int FunctionId { get; set; }

        [DataMember]
        public string ClassName { get; set; }

        [DataMember]
        public string InitData { get; set; }
    }
}
