// Stand-in for the FDT 3 common components: the start page of a web user interface for one language.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class StartPageInfo : FdtDatatype<StartPageInfo>
    {
        [DataMember]
        public string Language { get; set; }

        [DataMember]
        public string Path { get; set; }
    }
}
