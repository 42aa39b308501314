using System;
using System.Linq;
using System.Reflection;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Finds an assembly by its full name, version included: among the loaded ones, else by loading it.
    /// </summary>
    internal static class VersionSensitiveAssemblyCache
    {
        public static Assembly TryGetAssembly(AssemblyName assemblyName)
        {
            var loaded = AppDomain.CurrentDomain.GetAssemblies()
                .FirstOrDefault(a => AssemblyName.ReferenceMatchesDefinition(assemblyName, a.GetName())
                                     && (assemblyName.Version == null || assemblyName.Version == a.GetName().Version));
            if (loaded != null)
            {
                return loaded;
            }

            try
            {
                return Assembly.Load(assemblyName);
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
