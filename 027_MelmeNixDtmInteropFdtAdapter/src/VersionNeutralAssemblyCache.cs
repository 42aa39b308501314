using System;
using System.Linq;
using System.Reflection;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Finds an assembly by its simple name, whatever its version: among the loaded ones, else by loading it.
    /// </summary>
    internal static class VersionNeutralAssemblyCache
    {
        public static Assembly TryGetAssembly(AssemblyName assemblyName)
        {
            var loaded = AppDomain.CurrentDomain.GetAssemblies()
                .FirstOrDefault(a => string.Equals(a.GetName().Name, assemblyName.Name, StringComparison.OrdinalIgnoreCase));
            if (loaded != null)
            {
                return loaded;
            }

            try
            {
                return Assembly.Load(new AssemblyName(assemblyName.Name));
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
