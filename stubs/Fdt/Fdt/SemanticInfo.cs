// Stand-in for the FDT 3 common components: the meaning of an item (an application domain and a semantic id).
using System;
using System.Runtime.Serialization;

namespace Fdt
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SemanticInfo : FdtDatatype<SemanticInfo>
    {
        public SemanticInfo()
        {
        }

        public SemanticInfo(string applicationDomain, string semanticId)
        {
            ApplicationDomain = applicationDomain;
            SemanticId = semanticId;
        }

        [DataMember]
        public string ApplicationDomain { get; set; }

        [DataMember]
        public string SemanticId { get; set; }
    }
}
