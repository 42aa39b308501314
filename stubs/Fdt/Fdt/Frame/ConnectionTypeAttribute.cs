// Stand-in for the FDT 3 common components: names the connection types a protocol assembly declares (its *Type properties).
using System;

namespace Fdt.Frame
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class ConnectionTypeAttribute : Attribute
    {
        public ConnectionTypeAttribute(Type type)
        {
            Type = type;
        }

        public Type Type { get; private set; }
    }
}
