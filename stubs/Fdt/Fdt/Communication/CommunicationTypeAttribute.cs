// Stand-in for the FDT 3 common components: names the communication types a protocol assembly declares (its *Type properties).
using System;

namespace Fdt.Communication
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class CommunicationTypeAttribute : Attribute
    {
        public CommunicationTypeAttribute(Type type)
        {
            Type = type;
        }

        public Type Type { get; private set; }
    }
}
