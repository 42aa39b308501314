/*
 * Matches a host CLR version against a DTM's declared version field by field, with -1 in a host
 * field matching any value. With host 4.0 (Build and Revision -1), a DTM version of 4.0.30319
 * matches while 2.0.50727 does not.
 */
using System;

namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager
{
    internal class ClrVersionCompare
    {
        public static bool CompareClrVersions(Version hostVersion, Version dtmVersion)
        {
            if (!CompareField(hostVersion.Major, dtmVersion.Major))
            {
                return false;
            }
            if (!CompareField(hostVersion.Minor, dtmVersion.Minor))
            {
                return false;
            }
            if (!CompareField(hostVersion.Build, dtmVersion.Build))
            {
                return false;
            }
            if (!CompareField(hostVersion.Revision, dtmVersion.Revision))
            {
                return false;
            }
            return true;
        }

        private static bool CompareField(int host, int dtm)
        {
            // Only the host side is a wildcard; a DTM field of -1 against a set host field does
            // not match.
            if (host == -1)
            {
                return true;
            }
            return host == dtm;
        }
    }
}
