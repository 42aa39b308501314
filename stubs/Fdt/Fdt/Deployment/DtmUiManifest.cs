// Stand-in for the FDT 2 common components: manifest of a DTM user interface.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmUiManifest : FdtDatatype<DtmUiManifest>
    {
        [DataMember]
        public AssemblyInfo AssemblyInfo { get; set; }

        [DataMember]
        public FdtList<UiFunctionInfo> UiFunctionInfos { get; set; }
    }
}
