// Stand-in for the FDT common components: a function that opens a document.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DocumentFunction : ExecutableFunction
    {
        [DataMember]
        public Document Document { get; set; }
    }
}
