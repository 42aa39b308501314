// Stand-in for the FDT 3 common components: names the IO signal info types a protocol assembly declares (its *Type properties).
using System;

namespace Fdt.Dtm.IO
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class IOSignalInfoTypeAttribute : Attribute
    {
        public IOSignalInfoTypeAttribute(Type type)
        {
            Type = type;
        }

        public Type Type { get; private set; }
    }
}
