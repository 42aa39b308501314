// Stand-in for the FDT 2 common components: a document a DTM offers (help, manual).
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class Document : FdtDatatype<Document>
    {
        public enum DocumentClassification
        {
            DeviceHelp,
            Manual,
            Other
        }

        [DataMember]
        public DocumentClassification Classification { get; set; }

        [DataMember]
        public Uri PathOrUrl { get; set; }

        [DataMember]
        public string Label { get; set; }

        [DataMember]
        public string Help { get; set; }

        [DataMember]
        public string Language { get; set; }
    }
}
