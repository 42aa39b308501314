// Stand-in for MmSoftware.BinarySerialization: the white list of assemblies and types a formatter may bind.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace MmSoftware.BinarySerialization
{
    public class TypeWhiteList
    {
        private readonly List<KeyValuePair<string, bool>> trustedAssemblies = new List<KeyValuePair<string, bool>>();
        private readonly HashSet<Type> trustedTypes = new HashSet<Type>();
        private readonly List<Mapping> mappings = new List<Mapping>();

        /// <summary>
        /// Trusts the types of an assembly. With <paramref name="simple"/> only the simple name is compared,
        /// otherwise the full name.
        /// </summary>
        public void AddTrustedAssembly(string assemblyName, bool trusted, bool simple)
        {
            if (!trusted || string.IsNullOrEmpty(assemblyName))
            {
                return;
            }

            trustedAssemblies.Add(new KeyValuePair<string, bool>(simple ? new AssemblyName(assemblyName).Name : assemblyName, simple));
        }

        public void AddTrustedType(Type type, bool trusted)
        {
            if (trusted && type != null)
            {
                trustedTypes.Add(type);
            }
        }

        /// <summary>Binds a type stored under another (older) name and assembly to <paramref name="targetType"/>.</summary>
        public void AddTrustedTypeMapping(string typeName, string assemblyName, bool simple, Type targetType)
        {
            mappings.Add(new Mapping { TypeName = typeName, AssemblyName = assemblyName, Simple = simple, Target = targetType });
            AddTrustedType(targetType, true);
        }

        internal Type GetMappedType(string assemblyName, string typeName)
        {
            var name = new AssemblyName(assemblyName);
            var mapping = mappings.FirstOrDefault(m => m.TypeName == typeName
                && (m.Simple ? string.Equals(m.AssemblyName, name.Name, StringComparison.OrdinalIgnoreCase)
                             : string.Equals(m.AssemblyName, assemblyName, StringComparison.OrdinalIgnoreCase)));
            return mapping != null ? mapping.Target : null;
        }

        /// <summary>
        /// Types of the core library (primitives, strings, Guids, collections) are always trusted; other types when
        /// they, or their assembly, are on the list. Generic types and arrays need their arguments trusted too.
        /// </summary>
        internal bool IsTrusted(Type type)
        {
            if (type.IsArray)
            {
                return IsTrusted(type.GetElementType());
            }

            if (type.IsGenericType && !type.IsGenericTypeDefinition)
            {
                return IsTrusted(type.GetGenericTypeDefinition()) && type.GetGenericArguments().All(IsTrusted);
            }

            if (type.Assembly == typeof(object).Assembly || trustedTypes.Contains(type))
            {
                return true;
            }

            var assemblyName = type.Assembly.GetName();
            return trustedAssemblies.Any(a => a.Value
                ? string.Equals(a.Key, assemblyName.Name, StringComparison.OrdinalIgnoreCase)
                : string.Equals(a.Key, assemblyName.FullName, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Finds a type by name; an assembly is matched by simple name when its version differs.</summary>
        internal static Type ResolveType(string assemblyName, string typeName)
        {
            Type type = Type.GetType(typeName + ", " + assemblyName, false);
            if (type != null)
            {
                return type;
            }

            string simpleName = new AssemblyName(assemblyName).Name;
            var assembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == simpleName);
            return assembly != null ? assembly.GetType(typeName, false) : null;
        }

        private sealed class Mapping
        {
            public string TypeName;
            public string AssemblyName;
            public bool Simple;
            public Type Target;
        }
    }
}
