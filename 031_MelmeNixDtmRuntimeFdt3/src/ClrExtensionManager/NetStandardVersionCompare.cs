/*
 * Treats two versions as equal when their major and minor parts match, so 2.0 equals 2.0.3.
 */
using System;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager
{
    internal class NetStandardVersionCompare
    {
        public static bool CompareNetStandardVersions(Version netVersion, Version assemblyVersion)
        {
            return netVersion.Major == assemblyVersion.Major && netVersion.Minor == assemblyVersion.Minor;
        }
    }
}
