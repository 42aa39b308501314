// Stand-in for the FDT 2 common components: request to disconnect from a device.
using System;
using System.Runtime.Serialization;

namespace Fdt.Communication
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DisconnectRequest : FdtDatatype<DisconnectRequest>
    {
        [DataMember]
        public Guid CommunicationReference { get; set; }

        /// <summary>True: the pending transactions of the connection are ended at once; false: the disconnect waits for them.</summary>
        [DataMember]
        public bool AbortPendingTransactions { get; set; }
    }
}
