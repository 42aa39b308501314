// Stand-in for the FDT 2 common components: one audit trail entry.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.AuditTrail
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class AuditTrailNotification : FdtDatatype<AuditTrailNotification>
    {
        [DataMember]
        public string Text { get; set; }

        [DataMember]
        public string Descriptor { get; set; }
    }
}
