/*
 * Assembly-matching rules for a serialization binder: one compares against a full AssemblyName,
 * the other against a simple name plus a hex public key token. Both first compare names ignoring
 * case and then look at the type assembly's token. An assembly without a token matches on its name
 * alone, unless the binding policy sets CheckPublicKeyToken, in which case it throws. Token
 * equality itself is left to the base PublicKeyMatches.
 */
using System;
using System.Globalization;
using System.Reflection;
using System.Runtime.Serialization;
using MelmeNix.Runtime.BackwardCompatible;

internal abstract partial class TrustedTypeBinder : SerializationBinder
{
    private sealed partial class AssemblyNameBinder : AssemblyRule
    {
        /// <summary>
        /// Caches the expected token once. compareByName picks between exact full-name equality and
        /// a name-plus-token check.
        /// </summary>
        public AssemblyNameBinder(AssemblyName assemblyName, bool compareByName, bool extraCheck, TypeBindingPolicy typePolicy)
            : base(extraCheck, typePolicy)
        {
            this.assemblyName = assemblyName;
            this.compareByName = compareByName;
            this.publicKeyToken = this.assemblyName.GetPublicKeyToken();
        }

        public override string TargetName
        {
            get { return this.assemblyName.FullName; }
        }

        protected override bool MatchesAssembly(AssemblyName typeAssembly)
        {
            // Here version, culture and token must all match as part of the display name, and the
            // binding policy is never consulted.
            if (!this.compareByName)
            {
                return string.Equals(this.assemblyName.FullName, typeAssembly.FullName, StringComparison.OrdinalIgnoreCase);
            }

            if (!string.Equals(this.assemblyName.Name, typeAssembly.Name, StringComparison.OrdinalIgnoreCase))
            {
                return false;
            }

            // A null token means the type's assembly is not strong named.
            var publicKeyToken = typeAssembly.GetPublicKeyToken();
            if (publicKeyToken == null)
            {
                if (this.GetBindingPolicy().CheckPublicKeyToken)
                {
                    throw new InvalidOperationException("Output assembly is not strong named. AssemblyName: " + typeAssembly.FullName + ".");
                }
                else
                {
                    return true;
                }
            }

            return this.PublicKeyMatches(publicKeyToken);
        }
    }

    private sealed partial class SimpleNameBinder : AssemblyRule
    {
        public SimpleNameBinder(string simpleName, string publicKeyToken, bool extraCheck, TypeBindingPolicy typePolicy)
            : base(extraCheck, typePolicy)
        {
            this.simpleName = simpleName;

            // Any parse failure is rethrown as ArgumentException naming the parameter; a token
            // that parses must then be exactly 8 bytes long.
            try
            {
                this.publicKeyToken = ParseHexToken(publicKeyToken);
            }
            catch (Exception)
            {
                throw new ArgumentException("Can not parse publicKeyToken.", nameof(publicKeyToken));
            }

            if (this.publicKeyToken.Length != 8)
            {
                throw new ArgumentException("PublicKeyToken is not correct.", nameof(publicKeyToken));
            }
        }

        public override string TargetName
        {
            get { return this.simpleName; }
        }

        protected override bool MatchesAssembly(AssemblyName typeAssembly)
        {
            if (!string.Equals(this.simpleName, typeAssembly.Name, StringComparison.OrdinalIgnoreCase))
            {
                return false;
            }

            var publicKeyToken = typeAssembly.GetPublicKeyToken();

            if (publicKeyToken == null)
            {
                if (this.GetBindingPolicy().CheckPublicKeyToken)
                {
                    throw new InvalidOperationException("Output assembly is not strong named. AssemblyName: " + typeAssembly.FullName + ".");
                }
                else
                {
                    return true;
                }
            }

            return this.PublicKeyMatches(publicKeyToken);
        }

        private static byte[] ParseHexToken(string value)
        {
            // Every "0x" is removed, not only a leading one, and integer division drops an odd
            // trailing digit. For example, "0x0011223344556677" becomes 16 digits and yields the 8
            // bytes 00 to 77.
            value = value.Replace("0x", string.Empty);

            var bytes = new byte[value.Length / 2];
            for (var i = 0; i < bytes.Length; i++)
            {
                var valueString = value.Substring(i * 2, 2);
                bytes[i] = byte.Parse(valueString, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
            }
            return bytes;
        }
    }
}
