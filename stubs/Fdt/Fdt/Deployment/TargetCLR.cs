// Stand-in for the FDT 2 common components: a CLR version an assembly supports.
using System;
using System.Runtime.Serialization;

namespace Fdt.Deployment
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class TargetCLR : FdtDatatype<TargetCLR>
    {
        public TargetCLR()
        {
        }

        public TargetCLR(Version clrVersionNumber)
        {
            CLRVersionNumber = clrVersionNumber;
        }

        [DataMember]
        public Version CLRVersionNumber { get; set; }
    }
}
