// Stand-in for the FDT 2 common components: reference to a class in an assembly (type name, assembly name).
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DynamicClassReference : FdtDatatype<DynamicClassReference>
    {
        public DynamicClassReference()
        {
        }

        public DynamicClassReference(Fdt.Deployment.AssemblyInfo assemblyInfo, string className)
        {
            AssemblyInfo = assemblyInfo;
            ClassName = className;
        }

        [DataMember]
        public Fdt.Deployment.AssemblyInfo AssemblyInfo { get; set; }

        [DataMember]
        public string ClassName { get; set; }
    }
}
