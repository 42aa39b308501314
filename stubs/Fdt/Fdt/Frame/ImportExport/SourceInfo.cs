// Stand-in for the FDT 2 common components: where an export comes from.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Frame.ImportExport
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SourceInfo : FdtDatatype<SourceInfo>
    {
        public SourceInfo()
        {
        }

        public SourceInfo(string projectId, string description)
        {
            ProjectId = projectId;
            Description = description;
        }

        [DataMember]
        public string ProjectId { get; set; }

        [DataMember]
        public string Description { get; set; }
    }
}
