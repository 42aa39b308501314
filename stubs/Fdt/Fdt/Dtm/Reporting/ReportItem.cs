// Stand-in for the FDT common components: an entry of a DTM's report list (a report or a group of reports).
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Reporting
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    [KnownType(typeof(ExecutableReport))]
    [KnownType(typeof(ReportGroup))]
    public abstract class ReportItem : FdtDatatype<ReportItem>
    {
        [DataMember]
        public string Label { get; set; }
        [DataMember]
        public string Description { get; set; }
    }
}
