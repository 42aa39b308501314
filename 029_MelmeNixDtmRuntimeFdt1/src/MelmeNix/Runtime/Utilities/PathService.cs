using System;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Paths that FDT 1.2 DTMs hand over as URIs (icons, documents).
    /// </summary>
    internal static class PathService
    {
        /// <summary>
        /// A file URI becomes its local path; any other text (a plain path, a relative path) stays as it is.
        /// </summary>
        public static string GetLocalPathFromUri(string uriOrPath)
        {
            Uri uri;
            if (!string.IsNullOrEmpty(uriOrPath) && Uri.TryCreate(uriOrPath, UriKind.Absolute, out uri) && uri.IsFile)
            {
                return uri.LocalPath;
            }

            return uriOrPath;
        }
    }
}
