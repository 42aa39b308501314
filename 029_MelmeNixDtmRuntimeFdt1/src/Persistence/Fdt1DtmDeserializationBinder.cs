using System;


namespace MelmeNix.DtmRuntime.Fdt1.Persistence
{
    /// <summary>
    /// Supports deserialization of legacy data / FdtX 1.1 compatibility.
    /// </summary>
    /// <remarks>Specify mscorlib/of the framework versions you want to support.</remarks>
    internal sealed class Fdt1DtmDeserializationBinder : TypeBinderBase
    {
        public Fdt1DtmDeserializationBinder()
        {
            // Only the assemblies of these three framework types are whitelisted, each for its
            // exact running version only. Because partial matching is allowed, they skip the
            // reflection-only check.
            AddToWhiteList(typeof (String).Assembly, true, false);
            AddToWhiteList(typeof (System.Drawing.Point).Assembly, true, false);
            AddToWhiteList(typeof (System.Collections.Specialized.StringCollection).Assembly, true, false);
        }

        protected override Type BindToTypeUnsafe(string assemblyName, string typeName)
        {
            // Runs only after the base class has checked the assembly name against the whitelist.
            return Type.GetType(typeName + ", "+ assemblyName);
        }
    }
}
