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
        /// <summary>FDT 3: the text of the error.</summary>
        [DataMember]
        public string ErrorDescriptor { get; set; }
    }
}
