// Stand-in for the FDT 3 common components: a web user interface function of a DTM's web UI manifest.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class WebUiFunctionInfo : FdtDatatype<WebUiFunctionInfo>
    {
        [DataMember]
        public int FunctionId { get; set; }

        [DataMember]
        public string InitData { get; set; }

        [DataMember]
        public FdtList<StartPageInfo> StartPages { get; set; }
    }
}
