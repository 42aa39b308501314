// Stand-in for the FDT 3 common components: the deployment manifest of an installed DTM (its info builder, init data
// and web UI manifests).
using System;
using System.Runtime.Serialization;
using Fdt.Dtm;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmManifest : FdtDatatype<DtmManifest>
    {
        [DataMember]
        public DynamicClassReference DtmInfoBuilderRef { get; set; }

        [DataMember]
        public string DtmInitData { get; set; }

        [DataMember]
        public FdtList<UiManifestRef> UiManifestRefs { get; set; }

        [DataMember]
        public string DtmRootPath { get; set; }
    }
}
