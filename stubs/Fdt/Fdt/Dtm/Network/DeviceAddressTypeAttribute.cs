// Stand-in for the FDT 3 common components: names the device address types a protocol assembly declares (its *Type properties).
using System;

namespace Fdt.Dtm.Network
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class DeviceAddressTypeAttribute : Attribute
    {
        public DeviceAddressTypeAttribute(Type type)
        {
            Type = type;
        }

        public Type Type { get; private set; }
    }
}
