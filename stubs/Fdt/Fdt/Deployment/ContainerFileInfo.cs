// Stand-in for the FDT 3 common components: the file that contains a DTM's web user interface package.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ContainerFileInfo : FdtDatatype<ContainerFileInfo>
    {
        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public Uri Path { get; set; }
    }
}
