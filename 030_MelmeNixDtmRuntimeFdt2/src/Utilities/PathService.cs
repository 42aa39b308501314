using System;
using System.IO;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Makes the paths of the FDT 2 runtime's settings absolute.
    /// </summary>
    internal static class PathService
    {
        /// <summary>
        /// A rooted path is returned as it is; a relative one is combined with the base folder.
        /// </summary>
        public static string ToAbsolute(string path, BaseFolder baseFolder)
        {
            if (string.IsNullOrEmpty(path) || Path.IsPathRooted(path))
            {
                return path;
            }

            return Path.GetFullPath(Path.Combine(GetFolder(baseFolder), path));
        }

        private static string GetFolder(BaseFolder baseFolder)
        {
            switch (baseFolder)
            {
                case BaseFolder.ApplicationFolder:
                    return AppDomain.CurrentDomain.BaseDirectory;
                case BaseFolder.AllUsersProfile:
                    return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                default:
                    throw new ArgumentOutOfRangeException(nameof(baseFolder));
            }
        }
    }
}
