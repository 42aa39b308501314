// Stand-in for the FDT 2 common components: where an assembly of a DTM lies and what it supports.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class AssemblyInfo : FdtDatatype<AssemblyInfo>
    {
        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public Uri Path { get; set; }

        [DataMember]
        public string PublicKeyToken { get; set; }

        [DataMember]
        public TargetPlatform SupportedTargetPlatform { get; set; }

        [DataMember]
        public FdtList<TargetCLR> SupportedCLRVersions { get; set; }

        [DataMember]
        public FdtList<TargetNetStandard> SupportedNetStandardVersions { get; set; }

        [DataMember]
        public Version Version { get; set; }

        [DataMember]
        public HardwarePlatform SupportedHardwarePlattform { get; set; }
    }
}
