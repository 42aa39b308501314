// Stand-in for the FDT 2 common components: one cause of an aborted connection and the DTM that reports it.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class AbortDetails : FdtDatatype<AbortDetails>
    {
        public AbortDetails(string cause, string dtmSystemGuiLabel)
        {
            Cause = cause;
            DtmSystemGuiLabel = dtmSystemGuiLabel;
        }

        [DataMember]
        public string Cause { get; set; }
        [DataMember]
        public string DtmSystemGuiLabel { get; set; }
    }
}
