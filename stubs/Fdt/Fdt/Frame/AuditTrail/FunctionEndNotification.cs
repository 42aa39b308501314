// Stand-in for the FDT 2 common components: audit trail entry of a finished function.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.AuditTrail
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class FunctionEndNotification : AuditTrailNotification
    {
        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public FunctionExecutionResultState ExecutionResult { get; set; }
    }
}
