// Stand-in for the FDT 3 common components: names the device ident info types a protocol assembly declares (its *Type properties).
using System;

namespace Fdt.Dtm
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class DeviceIdentInfoTypeAttribute : Attribute
    {
        public DeviceIdentInfoTypeAttribute(Type type)
        {
            Type = type;
        }

        public Type Type { get; private set; }
    }
}
