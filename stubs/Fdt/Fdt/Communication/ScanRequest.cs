// Stand-in for the FDT 2 common components: request to scan a bus.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ScanRequest : FdtDatatype<ScanRequest>
    {
        public ScanRequest()
        {
        }

        /// <summary>FDT 3: scan for devices of a protocol.</summary>
        public ScanRequest(Guid protocolId, ScanMode scanMode)
        {
            ProtocolId = protocolId;
            ScanMode = scanMode;
        }

        [DataMember]
        public Guid ProtocolId { get; set; }

        [DataMember]
        public ScanMode ScanMode { get; set; }
    }
}
