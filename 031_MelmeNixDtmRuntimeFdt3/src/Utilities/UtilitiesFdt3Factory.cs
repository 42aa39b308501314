using MelmeNix.DtmRuntime;

namespace MelmeNix.Runtime.Utilities.Fdt3
{
    /// <summary>
    /// Creates the runtime's utilities for the FDT 3 data types.
    /// </summary>
    internal static class UtilitiesFdt3Factory
    {
        /// <summary>The resolver of the type names the serializer writes along with FDT 3 data types.</summary>
        public static ITypeResolver CreateTypeResolver(IBaseAspects baseAspects)
        {
            return new DefaultTypeResolver();
        }
    }
}
