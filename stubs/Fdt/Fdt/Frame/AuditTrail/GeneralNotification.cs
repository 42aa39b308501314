// Stand-in for the FDT 2 common components: audit trail entry of a general message.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.AuditTrail
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class GeneralNotification : AuditTrailNotification
    {
        [DataMember]
        public string Message { get; set; }
    }
}
