// Stand-in for the FDT 3 interaction manager: a class the calls are traced to.
using System.Runtime.Serialization;
using Fdt.Deployment;

namespace Fdt.InteractionManagement.Configuration
{
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class LogSinkInfo
    {
        [DataMember]
        public AssemblyInfo AssemblyInfo { get; set; }

        [DataMember]
        public string ClassName { get; set; }
    }
}
