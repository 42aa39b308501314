// Stand-in for the FDT common components: a group of the functions of a DTM.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Functions
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class FunctionGroup : FunctionItem
    {
        [DataMember]
        public FdtList<FunctionItem> FunctionItems { get; set; }
        [DataMember]
        public ApplicationId? ApplicationId { get; set; }
    }
}
