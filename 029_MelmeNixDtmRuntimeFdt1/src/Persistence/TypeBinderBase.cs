/*
 * Limits the types that deserialization may bind to those in whitelisted assemblies, then hands
 * the actual lookup to a subclass. BindToType first requires that some whitelist entry matches the
 * requested assembly name. An entry matches by public key token, an inclusive version range, and
 * the simple name compared case-insensitively. When the first matching entry does not allow
 * partial matches, the assembly is loaded reflection-only and the type's serialization constructor
 * is checked for SecurityCriticalAttribute before binding. Subclasses fill the list in their
 * constructors through AddToWhiteList and supply BindToTypeUnsafe.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Security;

namespace MelmeNix.DtmRuntime.Fdt1.Persistence
{
    internal abstract class TypeBinderBase : SerializationBinder
    {
        #region white list
        /// <summary>
        /// Entries are searched in insertion order, and only the first matching entry decides
        /// whether the reflection-only check runs.
        /// </summary>
        private readonly List<WhiteListElem> _whiteList;

        protected TypeBinderBase()
        {
            _whiteList = new List<WhiteListElem>();
        }

        /// <summary>
        /// Whitelists the exact identity of asm: its version becomes both minimum and maximum. The
        /// assembly name must carry a public key token, otherwise the entry's constructor throws
        /// ArgumentException.
        /// </summary>
        protected void AddToWhiteList(Assembly asm, bool allowPartialMatch, bool recursive)
        {
            _whiteList.Add(new WhiteListByAssemblyName(asm.GetName(), allowPartialMatch, recursive));
        }

        protected void AddToWhiteList(string name, string publicKeyToken, bool recursive)
        {
            _whiteList.Add(new WhiteListByKeyToken(name, publicKeyToken, recursive));
        }
        #endregion

        #region binder
        /// <summary>
        /// Throws InvalidOperationException when no entry matches. Each IsMatch call also throws
        /// when the requested name carries no public key token at all, and constructing
        /// AssemblyName throws on a malformed name.
        /// </summary>
        public sealed override Type BindToType(string unsafeAssemblyName, string typeName)
        {
            // type name *is* subject to attacks, but since we're never casting we're just not ever going to return a malicious type name. (even if we did, it would just cause a serialization exception.)
            
            // White list
            // The assembly name is not.
            if (!_whiteList.Any(x => x.IsMatch(unsafeAssemblyName)))
            {
                throw new InvalidOperationException("Not allowed to resolve");
            }

            // Uses the same predicate as the check above, so First cannot come up empty here.
            var whitelisted = _whiteList.First(x => x.IsMatch(unsafeAssemblyName)); 

            // Check (*sigh* partially duplicate) for any obvious security critical code. The AppDomains are different, so we'll be checking most likely for 
            // security critical code that's been JIT inlined - which won't have the SecurityCriticalAttribute present.
            // Unfortunately, we need that assembly in order to check it for security critical attributes. 
            if (!whitelisted.PartialMatchAllowed())
            {
                bool hasSecurityCriticalCode;
                // The resolve handler is attached only around the load below and removed in
                // finally. This keeps dependency resolution during ReflectionOnlyLoad limited to
                // whitelisted names.
                try
                {
                    // Some other library may also try to resolve that assembly: Latest attempt triumphs. 
                    AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve += AssemblyResolve;

                    // resolve possible binding remapping
                    unsafeAssemblyName = AppDomain.CurrentDomain.ApplyPolicy(unsafeAssemblyName);

                    // A reflection-only load reads metadata without running any code from the
                    // assembly.
                    var asm = Assembly.ReflectionOnlyLoad(unsafeAssemblyName);
                    
                    var type = asm.GetType(typeName);

                    // Structs, interfaces and enums skip the constructor inspection and count as
                    // free of critical code.
                    if (!type.IsClass)
                    {
                        hasSecurityCriticalCode = false;
                    }
                    else
                    {
                        // Looks for the constructor taking (SerializationInfo, StreamingContext),
                        // public or not. Attributes are read through GetCustomAttributesData
                        // because attribute objects cannot be created for types from a
                        // reflection-only load.
                        var deserializationConstructor = type.GetConstructor(BindingFlags.NonPublic | BindingFlags.Public| BindingFlags.Instance, null, CallingConventions.Any, new[] { typeof(SerializationInfo), typeof(StreamingContext) }, null);

                        //no de serialization constructor, can't be malicious (at least not in a way that matters...)
                        hasSecurityCriticalCode = deserializationConstructor != null && deserializationConstructor.GetCustomAttributesData().Any(x => x.Constructor.DeclaringType == typeof(SecurityCriticalAttribute));
                    }
                }
                finally
                {
                    AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve -= AssemblyResolve;
                }

                // Example: a class whose serialization constructor is marked SecurityCritical is
                // rejected here even though its assembly passed the whitelist.
                if (hasSecurityCriticalCode)
                {
                    throw new InvalidOperationException("Not allowed to load type: Security Critical Code detected.");
                }
            }

            // Performa the actual type binding
            return BindToTypeUnsafe(unsafeAssemblyName, typeName);
        }

        /// <summary>
        /// Called only after the whitelist and critical-code checks pass. It receives the assembly
        /// name after binding policy has been applied, when the check ran.
        /// </summary>
        protected abstract Type BindToTypeUnsafe(string assemblyName, string typeName);
        
        /// <summary>
        /// Resolves dependencies needed during the reflection-only load. A dependency outside the
        /// whitelist throws InvalidOperationException, which propagates out of BindToType.
        /// </summary>
        private Assembly AssemblyResolve(object sender, ResolveEventArgs args)
        {
            // disallowed resolve
            if (!_whiteList.Any(x => x.IsMatch(args.Name)))
            {
                throw new InvalidOperationException("Not allowed to resolve");
            }
            
            return Assembly.ReflectionOnlyLoad(args.Name);
        }
        #endregion

        #region explicit wlan
        /// <summary>
        /// Base for list entries. It holds the token a candidate must carry and the flag that lets
        /// BindToType skip the reflection-only inspection.
        /// </summary>
        private abstract class WhiteListElem
        {
            protected byte[] RequiredKeyToken;

            private readonly bool _partialMatch;

            protected WhiteListElem(bool allowPartialMatch)
            {
                _partialMatch = allowPartialMatch;
            }

            public bool PartialMatchAllowed()
            {
                return _partialMatch;
            }

            public bool IsMatch(string assemblyName)
            {
                var name = new AssemblyName(assemblyName);
                return IsMatch(name);
            }

            protected abstract bool IsMatch(AssemblyName assemblyName);

            /// <summary>
            /// A missing required token or a length mismatch returns false before any bytes are
            /// compared; otherwise the tokens must match byte for byte.
            /// </summary>
            protected bool IsMatchByToken(AssemblyName assemblyName)
            {
                var token = assemblyName.GetPublicKeyToken();

                if (token == null)
                {
                    throw new InvalidOperationException("Binding assembly " + assemblyName.FullName + " which is not strong named");
                }

                if (RequiredKeyToken == null)
                {
                    return false;
                }

                if (RequiredKeyToken.Length != token.Length)
                {
                    return false;
                }

                return RequiredKeyToken.SequenceEqual(token);
            }
        }
        #endregion

        #region white list entries
        private sealed class WhiteListByAssemblyName : WhiteListElem
        {
            #region members
            private byte[] _allowedPublicToken;
            private readonly Version _minVersion;
            private readonly Version _maxVersion;
            private string _name;
            #endregion

            public WhiteListByAssemblyName(AssemblyName name, bool allowPartialMatch, bool isRecursive) : base(allowPartialMatch)
            {
                Assign(name);
                _minVersion = name.Version;
                _maxVersion = name.Version;               
            }

            /// <summary>
            /// Admits any version from minVersion through maxVersion, both ends inclusive.
            /// </summary>
            public WhiteListByAssemblyName(AssemblyName name, Version minVersion, Version  maxVersion, bool allowPartialMatch, bool isRecursive) : base(allowPartialMatch)
            {
                Assign(name);
                _minVersion = minVersion;
                _maxVersion = maxVersion;     
            }

            /// <summary>
            /// All three checks must pass. The token check runs first, so a requested name without
            /// a token throws before version or name are looked at.
            /// </summary>
            protected override bool IsMatch(AssemblyName assemblyName)
            {
                if (!IsMatchByToken(assemblyName))
                {
                    return false;
                }

                if (!MatchesRange(assemblyName))
                {
                    return false;
                }

                // The requested name must equal the whitelisted name, ignoring case as assembly
                // names do.
                return string.Equals(_name, assemblyName.Name, StringComparison.OrdinalIgnoreCase);
            }

            private bool MatchesRange(AssemblyName toTest)
            {
                if (toTest.Version >= _minVersion)
                {
                    return toTest.Version <= _maxVersion;
                }

                return false;
            }

            /// <summary>
            /// Stores the simple name and sets RequiredKeyToken, which is the value IsMatchByToken
            /// compares against.
            /// </summary>
            private void Assign(AssemblyName name)
            {
                _name = name.Name;

                var token = name.GetPublicKeyToken();

                if (token == null)
                {
                    throw new ArgumentException("Name ["+ name.Name+"] does not contain required public token information and is therefore unsuited as permitted assembly.", "name");
                }

                _allowedPublicToken = token;
                RequiredKeyToken = token;
            }
        }

        private sealed class WhiteListByKeyToken : WhiteListElem
        {
            public WhiteListByKeyToken(string name, string publicToken, bool allowPartialMatch) : base(allowPartialMatch)
            {

            }
            protected override bool IsMatch(AssemblyName assemblyName)
            {
                throw new NotSupportedException();
            }
        }
        #endregion
    }
}
