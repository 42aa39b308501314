// Stand-in for the FDT 3 common components: a .NET Standard version an assembly supports.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class TargetNetStandard : FdtDatatype<TargetNetStandard>
    {
        public TargetNetStandard()
        {
        }

        public TargetNetStandard(Version netStandardVersion)
        {
            NetStandardVersion = netStandardVersion;
        }

        [DataMember]
        public Version NetStandardVersion { get; set; }
    }
}
