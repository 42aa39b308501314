using System;
using System.Reflection;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Creates objects of runtime assemblies that the core does not reference (the FDT version runtimes), by
    /// type and assembly name.
    /// </summary>
    internal static class RuntimeFrameReflectionFactory
    {
        public static T CreateRuntimeInstance<T>(string typeName, string assemblyName) where T : class
        {
            Assembly assembly = Assembly.Load(new AssemblyName(assemblyName));
            Type type = assembly.GetType(typeName, true);
            var instance = Activator.CreateInstance(type) as T;
            if (instance == null)
            {
                throw new InvalidOperationException(string.Format("Type {0} of assembly {1} does not implement {2}.", typeName, assemblyName, typeof(T).FullName));
            }

            return instance;
        }
    }
}
