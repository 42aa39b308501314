// Stand-in for the FDT 2 common components: identification data of a device type, matched against scan results.
using System;
using System.Runtime.Serialization;
using Fdt;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceIdentInfo : FdtDatatype<DeviceIdentInfo>
    {
        /// <summary>
        /// How well this identification matches what a scan found. The protocol-specific identifications override
        /// it; the general one matches nothing.
        /// </summary>
        public virtual DeviceIdentMatchResult Match(DeviceScanInfo scanInfo)
        {
            return new DeviceIdentMatchResult(MatchLevel.NotMatched);
        }
    }
}
