// Stand-in for the FDT 2 common components: audit trail entry of a changed parameter.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.AuditTrail
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ParameterChangeNotification : AuditTrailNotification
    {
        public ParameterChangeNotification(ParameterDescription oldValue, ParameterDescription newValue)
        {
            OldValue = oldValue;
            NewValue = newValue;
        }

        [DataMember]
        public ParameterDescription OldValue { get; set; }

        [DataMember]
        public ParameterDescription NewValue { get; set; }
    }
}
