// Stand-in for the FDT 3 common components: names the network data types a protocol assembly declares (its *Type properties).
using System;

namespace Fdt.Dtm.Network
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class NetworkDataTypeAttribute : Attribute
    {
        public NetworkDataTypeAttribute(Type type)
        {
            Type = type;
        }

        public Type Type { get; private set; }
    }
}
