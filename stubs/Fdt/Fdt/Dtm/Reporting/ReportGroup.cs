// Stand-in for the FDT common components: a group of entries of a DTM's report list.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Reporting
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ReportGroup : ReportItem
    {
        [DataMember]
        public FdtList<ReportItem> ReportItems { get; set; }
    }
}
