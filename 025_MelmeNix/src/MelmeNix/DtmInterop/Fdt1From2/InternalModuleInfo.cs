/*
 * Holds the running assembly's simple name, read once at type initialization.
 */
using System.Reflection;

namespace MelmeNix.DtmInterop.Fdt1From2
{
    internal class InternalModuleInfo
    {
        public static readonly string ModuleName = Assembly.GetExecutingAssembly().GetName().Name;
    }
}
