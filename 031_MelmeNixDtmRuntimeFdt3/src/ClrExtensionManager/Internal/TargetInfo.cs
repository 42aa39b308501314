/*
 * Dictionary key that pairs a .NET Standard version with a temporary flag. Equals and GetHashCode
 * both use only the major and minor parts and the flag, so 2.0 and 2.0.1 with the same flag are
 * one key. The default dictionary comparer picks up the IEquatable implementation.
 */
using System;
using Fdt.ClrExtension;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager.Internal
{
    internal class TargetInfo : IEquatable<TargetInfo>
    {
        /// <summary>
        /// Taken from the surrogate target's version at construction.
        /// </summary>
        private readonly Version _netStandardVersion;
        private readonly bool _temporary;

        public TargetInfo(SurrogateTarget surrogateTarget, bool temporary)
        {
            _netStandardVersion = surrogateTarget.TargetNetStandard.NetStandardVersion;
            _temporary = temporary;
        }

        public Version NetStandardVersion => _netStandardVersion;

        public bool Temporary => _temporary;

        /// <summary>
        /// Null never equals anything. The flag is checked before the version.
        /// </summary>
        public bool Equals(TargetInfo other)
        {
            if (other == null)
            {
                return false;
            }

            if (Temporary != other.Temporary)
            {
                return false;
            }

            if (!NetStandardVersionCompare.CompareNetStandardVersions(NetStandardVersion, other.NetStandardVersion))
            {
                return false;
            }
            
            return true;
        }

        /// <summary>
        /// Uses only the fields Equals compares, which keeps equal keys in the same bucket. For 2.0
        /// non-temporary: 13*7+2=93, 93*7+0=651, 651*7+0=4557. The temporary form hashes to 4558.
        /// </summary>
        public override int GetHashCode()
        {
            unchecked
            {
                var hash = 13;
                hash = hash * 7 + NetStandardVersion.Major;
                hash = hash * 7 + NetStandardVersion.Minor;

                return hash * 7 + Temporary.GetHashCode();
            }
        }
    }
}
