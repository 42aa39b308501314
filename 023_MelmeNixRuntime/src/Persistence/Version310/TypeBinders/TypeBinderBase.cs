/*
 * Base for serialization binders that admit only types from whitelisted assemblies. Derived
 * constructors call AddToWhiteList. BindToType rejects any assembly name that matches no entry.
 * For entries not marked well known, it loads the assembly reflection-only and refuses classes
 * whose serialization constructor carries SecurityCriticalAttribute, then hands the request to
 * BindToTypeUnsafe. An entry matches either by full assembly name or by short name plus public key
 * token.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security;

namespace MelmeNix.Runtime.Persistence.Version310.TypeBinders
{
    public abstract class TypeBinderBase : SerializationBinder
    {
        protected TypeBinderBase()
        {
            _whiteListEntries = new List<WhiteListEntry>();
        }

        /// <summary>
        /// Sealed so derived binders cannot skip the whitelist and security checks; they supply
        /// only BindToTypeUnsafe.
        /// </summary>
        public sealed override Type BindToType(string assemblyName, string typeName)
        {
            bool inWhiteList = _whiteListEntries.Any(it => it.Compare(assemblyName));
            if (!inWhiteList)
                throw new InvalidOperationException("Attempt to deserialize an unsupported type.");

            // The first matching entry decides well-known status, so when entries overlap, the
            // order of the AddToWhiteList calls matters.
            bool isWellKnown = _whiteListEntries.First(it => it.Compare(assemblyName)).IsWellKnown;
            if (!isWellKnown)
            {
                try
                {
                    // Dependencies pulled in during the reflection-only load are checked against
                    // the same whitelist; the finally block always unsubscribes, even when a check
                    // throws.
                    AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve += ResolveReflectionOnly;

                    // The policy-adjusted name replaces the original and is also what
                    // BindToTypeUnsafe receives later.
                    assemblyName = AppDomain.CurrentDomain.ApplyPolicy(assemblyName);

                    Assembly assembly = Assembly.ReflectionOnlyLoad(assemblyName);

                    Type type = assembly.GetType(typeName);
                    // Value types and interfaces skip the constructor check and are bound
                    // directly; the finally block still runs.
                    if(!type.IsClass)
                        return BindToTypeUnsafe(assemblyName, typeName);


                    // Looks for the ISerializable-style constructor (SerializationInfo,
                    // StreamingContext) of any visibility; a class without one passes.
                    ConstructorInfo constructorInfo = type.GetConstructor(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic,
                        null,
                        CallingConventions.Any,
                        new[] {typeof (SerializationInfo), typeof (StreamingContext)},
                        null);
                        
                    if (constructorInfo != null)
                    {
                        // CustomAttributeData is used because attributes on reflection-only
                        // members cannot be instantiated through the usual GetCustomAttributes.
                        var customAttributes = CustomAttributeData.GetCustomAttributes(constructorInfo);
                        bool isSecurityCritical =
                            customAttributes.Any(
                                attributeData =>
                                    attributeData.Constructor.DeclaringType == typeof (SecurityCriticalAttribute));

                        if (isSecurityCritical)
                            throw new InvalidOperationException("Attempt to deserialize a security critical type.");
                    }
                }
                finally
                {
                    AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve -= ResolveReflectionOnly;
                }
            }

            return BindToTypeUnsafe(assemblyName, typeName);
        }

        protected abstract Type BindToTypeUnsafe(string assemblyName, string typeName);

        /// <summary>
        /// Throwing here aborts the reflection-only load when a dependency is outside the
        /// whitelist.
        /// </summary>
        private Assembly ResolveReflectionOnly(object sender, ResolveEventArgs args)
        {
            bool inWhiteList = _whiteListEntries.Any(it => it.Compare(args.Name));
            if (!inWhiteList)
                throw new InvalidOperationException("Attempt to deserialize an unsupported type.");

            Assembly assembly = Assembly.ReflectionOnlyLoad(args.Name);
            return assembly;
        }

        protected void AddToWhiteList(Assembly assembly, bool ignoreVersion, bool isWellKnown)
        {
            _whiteListEntries.Add(new WhiteListEntryWithAssemblyName(assembly.GetName(), ignoreVersion, isWellKnown));
        }

        protected void AddToWhiteList(string assemblyName, string publicTokenKey, bool isWellKnown)
        {
            _whiteListEntries.Add(new WhiteListEntryWithString(assemblyName, publicTokenKey, isWellKnown));
        }

        #region Nested Types

        private abstract class WhiteListEntry
        {
            public WhiteListEntry(bool isWellKnown)
            {
                IsWellKnown = isWellKnown;
            }

            public bool IsWellKnown { get; }

            public bool Compare(string assemblyName)
            {
                // The string is parsed into an AssemblyName, so version, culture and token parts
                // are split out before the subclass compares them.
                return Compare(new AssemblyName(assemblyName));
            }

            protected abstract bool Compare(AssemblyName assemblyName);

            /// <summary>
            /// Element-wise byte comparison; arrays of different lengths never match.
            /// </summary>
            protected static bool CompareArrays(byte[] a1, byte[] a2)
            {
                if (a1.Length != a2.Length)
                    return false;

                for (int i = 0; i < a1.Length; ++i)
                {
                    if (a1[i] != a2[i])
                        return false;
                }

                return true;
            }
        }

        private class WhiteListEntryWithAssemblyName : WhiteListEntry
        {
            public WhiteListEntryWithAssemblyName(AssemblyName assemblyName, bool ignoreVersion, bool isWellKnown) : base(isWellKnown)
            {
                _assemblyName = assemblyName;
                _ignoreVersion = ignoreVersion;
            }

            protected override bool Compare(AssemblyName assemblyName)
            {
                // Without ignoreVersion, the full display name must match, including version,
                // culture and token.
                if (!_ignoreVersion)
                    return string.Compare(_assemblyName.FullName, assemblyName.FullName, StringComparison.InvariantCultureIgnoreCase) == 0;

                // With ignoreVersion, only the short name (case-insensitive) and the public key
                // token have to agree.
                if (string.Compare(_assemblyName.Name, assemblyName.Name, StringComparison.InvariantCultureIgnoreCase) != 0)
                    return false;

                byte[] publicToken1 = _assemblyName.GetPublicKeyToken();
                byte[] publicToken2 = assemblyName.GetPublicKeyToken();
                bool tokensEq = CompareArrays(publicToken1, publicToken2);
                return tokensEq;
            }

            private readonly AssemblyName _assemblyName;
            private readonly bool _ignoreVersion;
        }

        private class WhiteListEntryWithString : WhiteListEntry
        {
            public WhiteListEntryWithString(string assemblyName, string publicToken, bool isWellKnown)
                : base(isWellKnown)
            {
                _assemblyName = assemblyName;
                try
                {
                    // Any parse failure is rethrown as an ArgumentException naming the parameter.
                    _publicToken = BinHexToByteArray(publicToken);
                }
                catch (Exception)
                {
                    throw new ArgumentException("Public Token should be a BinHex string", nameof(publicToken));
                }
                
                // A token must be exactly 8 bytes, i.e. 16 hex digits after newlines are removed.
                if (_publicToken.Length != 8)
                    throw new ArgumentException("Public Token should have 8 bytes", nameof(publicToken));
            }

            protected override bool Compare(AssemblyName assemblyName)
            {
                // Version and culture are never compared for string entries, only the short name
                // and token.
                if (string.Compare(_assemblyName, assemblyName.Name, StringComparison.InvariantCultureIgnoreCase) != 0)
                    return false;

                byte[] publicToken = assemblyName.GetPublicKeyToken();
                return CompareArrays(_publicToken, publicToken);
            }

            private static byte[] BinHexToByteArray(string binHex)
            {
                // Newlines are stripped first; an odd leftover character is dropped because the
                // length is halved with integer division, e.g. 17 characters give 8 bytes.
                binHex = binHex.Replace("\n", string.Empty);
                var array = new byte[binHex.Length / 2];
                for (int i = 0; i < array.Length; ++i)
                {
                    string byteAsHexString = binHex.Substring(i * 2, 2);
                    // Each pair of hex digits, parsed with the invariant culture, becomes one
                    // byte.
                    array[i] = Byte.Parse(byteAsHexString, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
                }
                return array;
            }

            private readonly string _assemblyName;
            private readonly byte[] _publicToken;
        }
        #endregion

        /// <summary>
        /// Populated only through AddToWhiteList and read without locking on every bind.
        /// </summary>
        private readonly List<WhiteListEntry> _whiteListEntries;
    }
}
