/*
 * Decides whether a CLR version matches a target version field by field. A -1 field in the first
 * version, as System.Version reports for an unset Build or Revision, matches any value.
 */
using System;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager
{
    internal class ClrVersionCompare
    {
        public static bool CompareClrVersions(Version version, Version targetVersion)
        {
            if (!CompareMajorMinorBuildRevision(version.Major, targetVersion.Major))
            {
                return false;
            }
            if (!CompareMajorMinorBuildRevision(version.Minor, targetVersion.Minor))
            {
                return false;
            }
            if (!CompareMajorMinorBuildRevision(version.Build, targetVersion.Build))
            {
                return false;
            }
            if (!CompareMajorMinorBuildRevision(version.Revision, targetVersion.Revision))
            {
                return false;
            }
            return true;
        }

        private static bool CompareMajorMinorBuildRevision(int x, int y)
        {
            // Only x acts as a wildcard: comparing 4.0.30319 against 4.0 gives false, while 4.0
            // against 4.0.30319 gives true.
            if (x == -1)
            {
                return true;
            }

            return x == y;
        }

    }
}
