using System;

namespace Fdt.InteractionManagement.Utilities
{
    /// <summary>
    /// The bitness of process and operating system and the common program files folders, where the
    /// DTMs are installed (under FDT\DTMs).
    /// </summary>
    internal static class SystemHelper
    {
        internal enum SpecialFolder
        {
            CommonProgramFiles,
            CommonProgramFilesX86
        }

        internal static bool Is64BitProcess
        {
            get { return Environment.Is64BitProcess; }
        }

        internal static bool Is64BitOs
        {
            get { return Environment.Is64BitOperatingSystem; }
        }

        internal static string GetFolderPath(SpecialFolder folder)
        {
            return folder == SpecialFolder.CommonProgramFilesX86
                ? Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFilesX86)
                : Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles);
        }
    }
}
