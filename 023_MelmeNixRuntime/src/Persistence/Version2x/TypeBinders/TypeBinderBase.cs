/*
 * Restricts deserialization to types from allow-listed assemblies before a derived class resolves
 * the type. Subclasses register entries through the two AddToWhiteList overloads. BindToType then
 * matches the requested assembly name against those entries. For a matched entry not marked
 * well-known, it loads the assembly reflection-only and rejects a class whose (SerializationInfo,
 * StreamingContext) constructor carries SecurityCriticalAttribute. Only after these checks does it
 * delegate to BindToTypeUnsafe, and the entry list is shared with the reflection-only resolve
 * handler.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security;


namespace MelmeNix.Runtime.Persistence.Version2x.TypeBinders
{
    public abstract class TypeBinderBase : SerializationBinder
    {
        #region ctor

        protected TypeBinderBase()
        {
            _whiteListEntries = new List<WhiteListEntry>();
        }

        #endregion

        #region Public methods

        protected void AddToWhiteList(Assembly assembly, bool ignoreVersion, bool isWellKnown)
        {
            // GetName captures the full identity, including version and public key token; with
            // ignoreVersion the entry later matches only on simple name and token.
            _whiteListEntries.Add(new WhiteListEntryWithAssemblyName(assembly.GetName(), ignoreVersion, isWellKnown));
        }

        protected void AddToWhiteList(string assemblyName, string publicTokenKey, bool isWellKnown)
        {
            // The token string is parsed here, so a malformed token, or one that does not decode
            // to 8 bytes, throws ArgumentException at registration instead of at bind time.
            _whiteListEntries.Add(new WhiteListEntryWithString(assemblyName, publicTokenKey, isWellKnown));
        }

        /// <summary>
        /// Sealed, so subclasses cannot override the checks and supply only BindToTypeUnsafe; a
        /// name matching no entry throws before any assembly is loaded.
        /// </summary>
        public sealed override Type BindToType(string assemblyName, string typeName)
        {
            // Check white list
            bool isWhiteListed = _whiteListEntries.Any(it => it.Compare(assemblyName));

            if (!isWhiteListed)
            {
                throw new InvalidOperationException("Attempt to deserialize an unsupported type.");
            }

            // Do not allow deserialization of security critical types, if not a well-known type
            bool entryIsWellKnown = _whiteListEntries.First(it => it.Compare(assemblyName)).IsWellKnown;

            // First picks the earliest registered matching entry, so when several entries match,
            // that entry's IsWellKnown flag alone decides whether the security-critical check
            // runs.
            if (!entryIsWellKnown)
            {
                bool isSecurityCritical = false;

                try
                {
                    // Subscribed before loading so that each dependency resolved during the
                    // reflection-only load also passes the allow-list; the finally unsubscribes
                    // even when loading throws.
                    AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve += ResolveReflectionOnly;

                    // The policy-rewritten name replaces the argument and is what BindToTypeUnsafe
                    // receives; for well-known entries the caller's name is passed on unchanged.
                    assemblyName = AppDomain.CurrentDomain.ApplyPolicy(assemblyName);

                    Assembly assembly = Assembly.ReflectionOnlyLoad(assemblyName);

                    Type type = assembly.GetType(typeName);

                    // Non-class types such as structs and enums skip the constructor check and
                    // keep isSecurityCritical false.
                    if (type.IsClass)
                    {
                        // Looks up the serialization constructor whether public or not; a class
                        // without one is not treated as security critical.
                        ConstructorInfo constructorInfo = type.GetConstructor(
                            BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, 
                            System.Reflection.CallingConventions.Any,
                            new [] { typeof(SerializationInfo), typeof(StreamingContext) }, null);

                        if (constructorInfo != null)
                        {
                            // Attributes of reflection-only loaded members cannot be instantiated,
                            // so their data is read and matched by the attribute constructor's
                            // declaring type.
                            IList<CustomAttributeData> constructorAttributes = CustomAttributeData.GetCustomAttributes(constructorInfo);

                            isSecurityCritical = constructorAttributes.Any(
                                attributeData => attributeData.Constructor.DeclaringType == typeof(SecurityCriticalAttribute));
                        }
                    }
                }
                finally
                {
                    AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve -= ResolveReflectionOnly;
                }

                if (isSecurityCritical)
                {
                    throw new InvalidOperationException("Attempt to deserialize a security critical type.");
                }
            }

            return BindToTypeUnsafe(assemblyName, typeName);
        }

        #endregion

        #region Private Methods

        private Assembly ResolveReflectionOnly(object sender, ResolveEventArgs args)
        {
            // Runs for each dependency the reflection-only load asks for; throwing for a name not
            // on the list aborts the load in BindToType.
            bool isWhiteListed = _whiteListEntries.Any(it => it.Compare(args.Name));

            if (!isWhiteListed)
            {
                throw new InvalidOperationException("Attempt to deserialize an unsupported type.");
            }

            Assembly assembly = Assembly.ReflectionOnlyLoad(args.Name);

            return assembly;
        }
        #endregion

        #region Protected Abstract Methods

        /// <summary>
        /// Called only after the allow-list and security-critical checks have passed.
        /// </summary>
        protected abstract Type BindToTypeUnsafe(string assemblyName, string typeName);

        #endregion       

        #region Internal classes

        abstract class WhiteListEntry
        {
            #region ctor

            public WhiteListEntry(bool isWellKnown)
            {
                IsWellKnown = isWellKnown;
            }

            #endregion

            #region Public Properties

            public bool IsWellKnown { get; }

            #endregion

            #region Public methods

            /// <summary>
            /// Parses the string into an AssemblyName so entries compare name parts instead of raw
            /// text; a malformed name throws from the AssemblyName constructor.
            /// </summary>
            public bool Compare(string assemblyName)
            {
                return Compare(new AssemblyName(assemblyName));
            }

            #endregion

            #region Abstract methods

            protected abstract bool Compare(AssemblyName assemblyName);

            /// <summary>
            /// A null array equals only another null array; otherwise lengths and every byte must
            /// match.
            /// </summary>
            protected static bool CompareArrays(byte[] a1, byte[] a2)
            {
                if (a1 == null || a2 == null)
                {
                    return a1 == a2;
                }

                if (a1.Length != a2.Length)
                {
                    return false;
                }

                for (int i = 0; i < a1.Length; ++i)
                {
                    if (a1[i] != a2[i])
                    {
                        return false;
                    }
                }

                return true;
            }
            #endregion
        }

        private class WhiteListEntryWithAssemblyName : WhiteListEntry
        {
            #region ctor

            public WhiteListEntryWithAssemblyName(AssemblyName assemblyName, bool ignoreVersion, bool isWellKnown)
                : base(isWellKnown)
            {
                _assemblyName = assemblyName;
                _ignoreVersion = ignoreVersion;
            }
            #endregion

            #region Protected Methods

            protected override bool Compare(AssemblyName assemblyName)
            {
                // Without ignoreVersion the whole display name must match case-insensitively, so
                // version, culture and token all count.
                if (!_ignoreVersion)
                {
                    return string.Compare(_assemblyName.FullName, assemblyName.FullName, StringComparison.InvariantCultureIgnoreCase) == 0;
                }

                if (string.Compare(_assemblyName.Name, assemblyName.Name, StringComparison.InvariantCultureIgnoreCase) != 0)
                {
                    return false;
                }

                // With ignoreVersion only the simple name and the token are compared, so any
                // version or culture of the same signed assembly matches.
                byte[] t1 = _assemblyName.GetPublicKeyToken();
                byte[] t2 = assemblyName.GetPublicKeyToken();

                return CompareArrays(t1, t2);
            }

            #endregion

            #region Private fields

            private readonly AssemblyName _assemblyName;

            private readonly bool _ignoreVersion;

            #endregion
        }

        private class WhiteListEntryWithString : WhiteListEntry
        {
            #region ctor

            public WhiteListEntryWithString(string assemblyName, string publicToken, bool isWellKnown)
                : base(isWellKnown)
            {
                _assemblyName = assemblyName;

                try
                {
                    _publicToken = BinHexToByteArray(publicToken);
                }
                catch (Exception)
                {
                    throw new ArgumentException("Public Token should be a BinHex string", "publicToken");
                }

                // Public key tokens are 8 bytes, so any other decoded length is rejected.
                if (_publicToken.Length != 8)
                {
                    throw new ArgumentException("Public Token should have 8 bytes", "publicToken");
                }
            }
            #endregion

            #region Protected Methods

            protected override bool Compare(AssemblyName assemblyName)
            {
                // Only the simple name and the token are checked, so every version and culture of
                // that assembly is accepted.
                if (string.Compare(_assemblyName, assemblyName.Name, StringComparison.InvariantCultureIgnoreCase) != 0)
                {
                    return false;
                }
                
                byte[] t = assemblyName.GetPublicKeyToken();

                return CompareArrays(_publicToken, t);
            }

            #endregion

            #region Private methods

            private static byte[] BinHexToByteArray(string binHex)
            {
                // Newlines are removed so a token split across lines still parses; each remaining
                // pair of characters becomes one byte.
                binHex = binHex.Replace("\n", string.Empty);

                // Halving the length means "0a1b" gives 2 bytes, 0x0A and 0x1B; an odd trailing
                // character is silently dropped.
                byte[] result = new byte[binHex.Length / 2];

                for (int k = 0; k < result.Length; ++k)
                {
                    string hexByte = binHex.Substring(k * 2, 2);

                    // A non-hex pair makes byte.Parse throw, which the constructor turns into
                    // ArgumentException.
                    result[k] = byte.Parse(hexByte, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
                }

                return result;
            }
            #endregion

            #region Private fields

            private readonly string _assemblyName;

            private readonly byte[] _publicToken;

            #endregion
        }
        #endregion

        #region Private fields

        /// <summary>
        /// Filled only through AddToWhiteList, with no removal, and read by both BindToType and
        /// ResolveReflectionOnly.
        /// </summary>
        private readonly List<WhiteListEntry> _whiteListEntries;

        #endregion
    }
}
