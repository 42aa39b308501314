// Stand-in for the FDT 3 common components: a value of a device identification with its match rule.
using System;
using System.Runtime.Serialization;

namespace Fdt.Dtm
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class DeviceIdentValue<T>
    {
        public DeviceIdentValue()
        {
        }

        public DeviceIdentValue(T value)
        {
            Value = value;
        }

        /// <summary>The value the device reports.</summary>
        [DataMember]
        public T Value { get; set; }

        /// <summary>Instead of a value: expressions the value the device reports must match.</summary>
        [DataMember]
        public FdtList<RegularExpression> RegularExpressions { get; set; }

        /// <summary>The name of the value in the protocol's identification.</summary>
        [DataMember]
        public string ProtocolSpecificName { get; set; }
    }
}
