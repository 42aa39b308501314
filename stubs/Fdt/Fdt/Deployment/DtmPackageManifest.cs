// Stand-in for the FDT 3 common components: the manifest of a DTM setup package (the installer package file).
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DtmPackageManifest : FdtDatatype<DtmPackageManifest>
    {
        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public Uri PackageFile { get; set; }
    }
}
