/*
 * Identifies a surrogate loader by CLR version, target platform and temporary flag, and serves as
 * the dictionary key that SharedProxyManager uses to deduplicate and look up loaders. CLR versions
 * count as equal when ClrVersionCompare.CompareClrVersions accepts them, not only when they are
 * identical.
 */
using System;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm.Infrastructure;


namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager.Internal
{
    internal class TargetInfo : IEquatable<TargetInfo>
    {
        private readonly Version _clrVersion;
        private readonly TargetPlatform _targetPlatform;
        private readonly bool _temporary;

        /// <summary>
        /// Copies the version, platform and flag, so later changes to the SurrogateTarget do not
        /// affect the key.
        /// </summary>
        public TargetInfo(SurrogateTarget target, bool temporary)
        {
            _clrVersion = target.TargetClr.CLRVersionNumber;
            _targetPlatform = target.TargetPlatform;
            _temporary = temporary;
        }

        public Version ClrVersion => _clrVersion;

        public TargetPlatform TargetPlatform => _targetPlatform;

        public bool Temporary => _temporary;

        /// <summary>
        /// Checks the cheap temporary flag before the version comparison; a null argument is never
        /// equal.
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

            if (!ClrVersionCompare.CompareClrVersions(ClrVersion, other.ClrVersion))
            {
                return false;
            }

            if (TargetPlatform != other.TargetPlatform)
            {
                return false;
            }

            return true;
        }

        public override int GetHashCode()
        {
            // Add a prime number to start of hash calculation
            unchecked
            {
                // Combines the three fields with seed 13 and multiplier 7; unchecked lets any
                // overflow wrap instead of throwing.
                int hash = 13;
                hash = (hash * 7) + ClrVersion.GetHashCode();
                hash = (hash * 7) + TargetPlatform.GetHashCode();
                hash = (hash * 7) + Temporary.GetHashCode();
                return hash;
            }
        }
    }
}
