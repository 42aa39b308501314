// Stand-in for the FDT 3 common components: a regular expression a device identification value must match.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class RegularExpression : FdtDatatype<RegularExpression>
    {
        [DataMember]
        public string Text { get; set; }
    }
}
