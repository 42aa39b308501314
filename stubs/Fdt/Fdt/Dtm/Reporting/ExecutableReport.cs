// Stand-in for the FDT common components: a report the DTM can generate.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm.Reporting
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ExecutableReport : ReportItem
    {
        [DataMember]
        public int ReportId { get; set; }
        [DataMember]
        public Fdt.Dtm.Functions.ApplicationId? ApplicationId { get; set; }
        [DataMember]
        public bool ContainsOnlineData { get; set; }
        [DataMember]
        public int? LinkedFunctionId { get; set; }
    }
}
