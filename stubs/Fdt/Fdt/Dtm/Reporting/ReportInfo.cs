// Stand-in for the FDT 2 common components: the reports a DTM offers.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm.Reporting
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ReportInfo : FdtDatatype<ReportInfo>
    {
        [DataMember]
        public FdtList<ReportItem> AvailableReports { get; set; }
    }
}
