/*
 * Immutable key that identifies a surrogate loader target by CLR version, platform and a temporary
 * flag. The proxy managers' dictionaries use its Equals and GetHashCode to find targets and to
 * skip duplicates.
 */
using System;
using System.Security.Cryptography;
using clrExtension = Fdt.ClrExtension;
using Deployment = Fdt.Deployment;


namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager.Internal
{
    internal class TargetInfo : IEquatable<TargetInfo>
    {
        public TargetInfo(clrExtension.SurrogateTarget surrogateTarget, bool temporary)
        {
            ClrVersion = surrogateTarget.TargetClr.CLRVersionNumber;
            TargetPlatform = surrogateTarget.TargetPlatform;
            Temporary = temporary;
        }

        public Version ClrVersion { get; }
        public Deployment.TargetPlatform TargetPlatform { get; }
        public bool Temporary { get; }

        #region IEquatable<TargetInfo> members

        public bool Equals(TargetInfo other)
        {
            if (other == null)
            {
                return false;
            }
            if (this.Temporary != other.Temporary)
            {
                return false;
            }
            // Versions go through ClrVersionCompare, the same comparison the managers use when
            // they search by version.
            if (!ClrVersionCompare.CompareClrVersions(this.ClrVersion, other.ClrVersion))
            {
                return false;
            }
            if (this.TargetPlatform != other.TargetPlatform)
            {
                return false;
            }

            // this is it
            return true;
        }

        #endregion

        #region Object methods

        /// <summary>
        /// Combines the three fields as ((13*7 + h(ClrVersion))*7 + h(TargetPlatform))*7 +
        /// h(Temporary).
        /// </summary>
        public override int GetHashCode()
        {
            const int PRIME = 7;
            int hashcode = 13;
            hashcode = hashcode * PRIME + this.ClrVersion.GetHashCode();
            hashcode = hashcode * PRIME + this.TargetPlatform.GetHashCode();
            hashcode = hashcode * PRIME + this.Temporary.GetHashCode();
            return hashcode;
        }

        #endregion
    }
}
