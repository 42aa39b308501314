// Stand-in for the FDT 2 common components: a communication error reported with a state change.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class CommunicationError : FdtDatatype<CommunicationError>
    {
        public CommunicationError()
        {
        }

        public CommunicationError(CommunicationErrors error, string dtmSystemGuiLabel)
        {
            Error = error;
            DtmSystemGuiLabel = dtmSystemGuiLabel;
        }

        /// <summary>The kind of the error.</summary>
        [DataMember]
        public CommunicationErrors Error { get; set; }

        /// <summary>The label of the DTM (channel) that reports the error.</summary>
        [DataMember]
        public string DtmSystemGuiLabel { get; set; }

        /// <summary>FDT 3: the text of the error.</summary>
        [DataMember]
        public string ErrorDescriptor { get; set; }
    }
}
