// Stand-in for the FDT 2 common components: the setup manifest (*.setup) of a DTM installation package.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SetupManifest : FdtDatatype<SetupManifest>
    {
        [DataMember]
        public string SetupName { get; set; }

        [DataMember]
        public Uri SetupUrl { get; set; }
    }
}
