/*
 * Two nested binders decide whether an assembly name matches a stored identity. Each one sets the
 * inherited m_storedPublicKeyToken and leaves the version decision to IsSameVersion.
 * FullMatchTypeBinder takes its token from a stored AssemblyName. NameMatchTypeBinder takes a
 * simple name and a hex token string and rejects any token that does not parse to exactly eight
 * bytes.
 */
using System;
using System.Globalization;
using System.Reflection;
using MelmeNix.DtmRuntime.Fdt1.Resources;

namespace MelmeNix.DtmRuntime.Fdt1.Persistence
{
    /// <summary>
    /// Base class to bind persistent data to its current corresponding data types.
    /// </summary>
    internal abstract partial class TypeBinderBase : System.Runtime.Serialization.SerializationBinder
    {
        private sealed class FullMatchTypeBinder : TypeBinderBase.AssemblyMatchTypeBinder
        {
            private readonly AssemblyName m_storedAssemblyName;
            private readonly bool m_useAssemblyNameMapping;

            public FullMatchTypeBinder(AssemblyName storedAssemblyName, bool useAssemblyNameMapping, bool useAssemblyCompatibilityResolving)
                : base(useAssemblyCompatibilityResolving)
            {
                m_storedAssemblyName = storedAssemblyName;
                m_useAssemblyNameMapping = useAssemblyNameMapping;
                m_storedPublicKeyToken = m_storedAssemblyName.GetPublicKeyToken();
            }

            protected override bool DoMatch(AssemblyName assemblyName)
            {
                // Without name mapping, the binder requires the whole display name to be equal,
                // ignoring case, and never calls IsSameVersion.
                if (m_useAssemblyNameMapping == false)
                {
                    return String.Equals(m_storedAssemblyName.FullName, assemblyName.FullName, StringComparison.OrdinalIgnoreCase);
                }

                // With name mapping, only the simple name has to match; culture and token in the
                // full name are not compared here.
                if (String.Equals(m_storedAssemblyName.Name, assemblyName.Name, StringComparison.OrdinalIgnoreCase) == false)
                {
                    return false;
                }

                return IsSameVersion(assemblyName);
            }
        }

        private sealed class NameMatchTypeBinder : TypeBinderBase.AssemblyMatchTypeBinder
        {
            private readonly string m_storedAssemblyName;

            public NameMatchTypeBinder(string assemblyName, string publicKeyToken, bool useAssemblyCompatibilityResolving)
                : base(useAssemblyCompatibilityResolving)
            {
                m_storedAssemblyName = assemblyName;

                // A null token or a non-hex pair throws inside Get, and that error is rethrown as
                // an ArgumentException on publicKeyToken.
                try
                {
                    m_storedPublicKeyToken = Get(publicKeyToken);
                }
                catch (Exception)
                {
                    throw new ArgumentException(TypeBinderBaseResources.TypeBinderBaseArgumentExceptionInvalidHexString, "publicKeyToken");
                }

                // Any length other than eight bytes is rejected, whether shorter or longer. For
                // example, sixteen hex digits pass, while fourteen give seven bytes and throw.
                if (m_storedPublicKeyToken.Length != 8)
                {
                    throw new ArgumentException(TypeBinderBaseResources.TypeBinderBaseArgumentExceptionTooLongHexString, "publicKeyToken");
                }
            }

            protected override bool DoMatch(AssemblyName assemblyName)
            {
                if (string.Equals(m_storedAssemblyName, assemblyName.Name, StringComparison.OrdinalIgnoreCase) == false)
                {
                    return false;
                }

                return IsSameVersion(assemblyName);
            }

            private static byte[] Get(string value)
            {
                // Spaces are removed, so "ab cd" and "abcd" both give two bytes. An odd trailing
                // digit is dropped because the length is divided by two: seventeen digits give
                // eight bytes.
                value = value.Replace(" ", string.Empty);
                var bytes = new byte[value.Length / 2];
                for (var i = 0; i < bytes.Length; i++)
                {
                    var hex = value.Substring(i * 2, 2);
                    bytes[i] = byte.Parse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
                }

                return bytes;
            }
        }
    }
}
