// Stand-in for the FDT 3 common components: the manifest of a DTM's web user interfaces (their package file and
// functions).
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmWebUiManifest : FdtDatatype<DtmWebUiManifest>
    {
        [DataMember]
        public ContainerFileInfo ContainerFileInfo { get; set; }

        [DataMember]
        public FdtList<WebUiFunctionInfo> WebUiFunctionInfos { get; set; }
    }
}
