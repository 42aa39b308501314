// Stand-in for the FDT 3 CLR extension: manifest of an installed CLR extension (its proxy assembly and class, the
// .NET Standard versions it hosts).
using System;
using System.Runtime.Serialization;
using Fdt.Deployment;

namespace Fdt.ClrExtension
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ClrExtensionManifest : FdtDatatype<ClrExtensionManifest>
    {
        [DataMember]
        public AssemblyInfo ProxyAssembly { get; set; }

        [DataMember]
        public string ProxyClassName { get; set; }

        [DataMember]
        public FdtList<TargetNetStandard> TargetNetStandardVersions { get; set; }
    }
}
