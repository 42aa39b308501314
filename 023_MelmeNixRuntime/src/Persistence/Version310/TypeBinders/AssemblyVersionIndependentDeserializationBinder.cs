/*
 * Restricts deserialization to a whitelist of assemblies and resolves type names without demanding
 * exact assembly versions. The constructor registers the allowed assemblies with the base class,
 * which vets each request before calling BindToTypeUnsafe here. Binding first tries a fixed
 * name-to-type map, then looks up an already loaded "Fdt.Datatypes" assembly by short name, and
 * finally falls back to Type.GetType. The static caches are read under locks because binders on
 * different threads share them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Security;

namespace MelmeNix.Runtime.Persistence.Version310.TypeBinders
{
    internal sealed class AssemblyVersionIndependentDeserializationBinder : TypeBinderBase
    {
        public AssemblyVersionIndependentDeserializationBinder()
        {
            // These three entries match on name and public key token with the version ignored, and
            // are not well known, so the base class inspects their types reflection-only first.
            AddToWhiteList(typeof(Object).Assembly, true, false);
            AddToWhiteList(typeof(System.Collections.Specialized.StringCollection).Assembly, true, false);
            AddToWhiteList(typeof(System.Drawing.Point).Assembly, true, false);

            // Marked well known, so types from this assembly skip the reflection-only inspection.
            AddToWhiteList(typeof(Fdt.FdtDatatype<>).Assembly, true, true);
            // Matched by short name plus token string, so any version of this assembly passes the
            // whitelist.
            AddToWhiteList(RuntimeFrameAssemblyName, FccPublicToken, true);
        }

        protected override Type BindToTypeUnsafe(string assemblyName, string typeName)
        {
            Type type;
            // A hit returns the mapped type whatever assemblyName says, so these types bind across
            // assembly versions.
            if (TypesBinder.TryGetType(typeName, out type))
                return type;

            // The check is a case-insensitive prefix test, so any name beginning with this text
            // takes this path.
            if (assemblyName.StartsWith(Fdt2DatatypesAssemblyName, StringComparison.OrdinalIgnoreCase))
            {
                // The version is dropped and an already loaded assembly is used; if none is
                // loaded, control falls through to Type.GetType.
                Assembly assembly = AssemblyCache.GetAssemblyWithoutVersion(new AssemblyName(assemblyName));
                if (assembly != null)
                    return assembly.GetType(typeName);
            }

            // Type.GetType without throwOnError yields null when the type cannot be found, and
            // that null is returned as is.
            Type fallbackType = Type.GetType(string.Format("{0}, {1}", typeName, assemblyName));
            return fallbackType;
        }

        private static class AssemblyCache
        {
            public static Assembly GetAssemblyWithoutVersion(AssemblyName assemblyName)
            {
                // The cache is keyed by short name, so every version of an assembly maps to one
                // entry.
                string assemblyShortName = assemblyName.Name;
                lock (AssembliesLock)
                {
                    Assembly foundInCache;
                    if (Assemblies.TryGetValue(assemblyShortName, out foundInCache))
                        return foundInCache;

                    var foundInDomain =
                        AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(
                            a => a.GetName().Name == assemblyName.Name);
                    // Only successful lookups are cached, so a miss rescans the AppDomain on the
                    // next call.
                    if (foundInDomain != null)
                        Assemblies[assemblyShortName] = foundInDomain;

                    return foundInDomain;
                }
            }

            private static readonly Dictionary<string, Assembly> Assemblies = new Dictionary<string, Assembly>();
            private static readonly object AssembliesLock = new object();
        }


        private static class TypesBinder
        {
            static TypesBinder()
            {
                // Filled once in the static constructor and never changed afterwards.
                Types = new Dictionary<string, Type>
                {
                    {typeof (MelmeNix.DtmRuntime.Data.TopologyNodeType).FullName, typeof (MelmeNix.DtmRuntime.Data.TopologyNodeType)},
                    {typeof (BusAddress).FullName, typeof(BusAddress)},
                    {typeof (FDTVersion).FullName, typeof(FDTVersion)}
                };
            }

            public static bool TryGetType(string typeFullName, out Type type)
            {
                lock (TypesLock)
                {
                    return Types.TryGetValue(typeFullName, out type);
                }
            }

            private static readonly Dictionary<string, Type> Types;
            private static readonly object TypesLock = new object();
        }

        private const string RuntimeFrameAssemblyName = "RuntimeFrame";
        private const string FccPublicToken = "ffa0f8a804da1931";

        /// <summary>
        /// Used as a case-insensitive prefix in BindToTypeUnsafe.
        /// </summary>
        private const string Fdt2DatatypesAssemblyName = "Fdt.Datatypes";
    }
}
