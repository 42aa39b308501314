// Stand-in FDT 2 DTM: the connect request of the simulated bus.
using System;
using System.Runtime.Serialization;
using Fdt.Communication;

namespace SimDtmFdt2
{
    /// <summary>
    /// Connect request of the simulated bus: the address of the device to connect to.
    /// </summary>
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class SimBusConnectRequest : ConnectRequest
    {
        [DataMember]
        public string Address { get; set; }
    }
}
