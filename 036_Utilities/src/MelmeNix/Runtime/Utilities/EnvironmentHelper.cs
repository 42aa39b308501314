using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Text;
using MelmeNix.Runtime.Utilities.Native;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Reports process and OS bitness and resolves shell folders.
    /// </summary>
    public static class EnvironmentHelper
    {
        /// <summary>
        /// Folders defines all known special directories known in the Windows shell.
        /// </summary>
        public enum FolderId
        {
            AdministrativeTools = 0x30,
            CommonAdministrativeTools = 0x2f,
            ApplicationData = 0x1a,
            CommonAppData = 0x23,
            CommonDocuments = 0x2e,
            Cookies = 0x21,
            /// <summary>
            /// A flag bit rather than a folder; it is OR-ed with a folder id to request creation of
            /// that folder.
            /// </summary>
            CreateFlag = 0x8000,
            History = 0x22,
            InternetCache = 0x20,
            LocalApplicationData = 0x1c,
            MyPictures = 0x27,
            Personal = 0x05,
            ProgramFiles = 0x26,
            ProgramFilesX86 = 0x2a,
            CommonProgramFiles = 0x2b,
            CommonProgramFilesX86 = 0x2c,
            System = 0x25, // system directory ("SYSTEM32")
            Windows = 0x24,
            Fonts = 20,
        }
        
        /// <summary>
        /// Caches are filled lazily and unsynchronized; a race only recomputes the same value.
        /// </summary>
        private static bool? _is64Bit;

        private static bool? _is64BitProcess;

        /// <summary>
        /// Value that indicates whether to Fdt 1.2.x has to interact with 32-Bit or 64-Bit.
        /// </summary>
        public static bool HaveToUseFdt1Surrogate
        {
            get { return Is64BitProcess; }
        }

        /// <summary>
        /// Value that indicates whether the underlying OS is 64-bit or not.
        /// </summary>
        public static bool Is64BitOs
        {
            get
            {
                if (!_is64Bit.HasValue)
                {
                    // A 64-bit process implies a 64-bit OS; otherwise a 32-bit process running
                    // under WOW64 reveals one.
                    _is64Bit = Is64BitProcess || GetIs64BitOsInternal();
                }

                return _is64Bit.GetValueOrDefault();
            }
        }

        /// <summary>
        /// Value that indicates whether the current process using 64-bit or not.
        /// </summary>
        public static bool Is64BitProcess
        {
            get
            {
                if (!_is64BitProcess.HasValue)
                {
                    _is64BitProcess = GetIs64BitProcessInternal();
                }

                return _is64BitProcess.GetValueOrDefault();
            }
        }

        /// <summary>
        /// Gets the folder path for special directories defined in the win32 shell.
        /// </summary>
        /// <param name="folderId">Requested folder id <see cref="FolderId"/></param>
        /// <returns>Unicode string of the special directory.</returns>
        public static string GetFolderPath(FolderId folderId)
        {
            // 260 characters matches the shell's MAX_PATH (260) limit.
            var builder = new StringBuilder(260);
            try
            {
                // Any non-zero result, such as a folder that does not exist, yields an empty
                // string rather than an exception.
                if (NativeApis.SHGetFolderPath(IntPtr.Zero, (Int32)folderId, IntPtr.Zero, 0, builder) != 0)
                {
                    return string.Empty;
                }
            }
            catch (SEHException)
            {
                return string.Empty;
            }

            return builder.ToString();
        }

        private static bool GetIs64BitProcessInternal()
        {
            // get the internal pointer size of .net and check this
            return 0x8 == IntPtr.Size;
        }

        private static bool GetIs64BitOsInternal()
        {
            // On 64-bit Windows Vista (x64) we additionally check WOW64
            if ((!(Environment.OSVersion.Version.Major == 5 && Environment.OSVersion.Version.Minor >= 1) && 
                (Environment.OSVersion.Version.Major < 6)))
            {
                return false;
            }

            Process process = null;
            bool isWow64Process;

            using (process = Process.GetCurrentProcess())
            {
                // A failed call is treated as not WOW64, so the OS is then reported as 32-bit.
                if (Kernel32.IsWow64Process(process.Handle, out isWow64Process) == false)
                {
                    return false;
                }
            }

            return isWow64Process;
        }
    }
}
