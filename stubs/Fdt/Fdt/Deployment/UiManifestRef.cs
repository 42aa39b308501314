// Stand-in for the FDT 2 common components: the reference of a DTM manifest to one of its UI manifests (the file of
// the UI manifest, relative to the DTM's root folder). FDT 3 callers take it as the file name itself.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class UiManifestRef : FdtDatatype<UiManifestRef>
    {
        [DataMember]
        public string FileName { get; set; }

        public static implicit operator string(UiManifestRef manifestRef)
        {
            return manifestRef?.FileName;
        }

        public static implicit operator UiManifestRef(string fileName)
        {
            return fileName == null ? null : new UiManifestRef { FileName = fileName };
        }
    }
}
