/*
 * P/Invoke declarations for creating, setting, resetting and closing Win32 event objects.
 */
namespace MelmeNix.Runtime.WinApi
{
    using System;
    using System.Runtime.InteropServices; // DllImport, Marshal

    internal static class Kernel32WinApi
    {
        /// <summary>
        /// Returns IntPtr.Zero on failure, and a returned handle stays open until it is passed to
        /// CloseHandle. With manualReset false, a satisfied wait resets the event automatically.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateEvent(IntPtr eventAttributes, bool manualReset, bool initialState, string name);

        [DllImport("kernel32.dll")]
        public static extern bool SetEvent(IntPtr eventHandle);

        [DllImport("kernel32.dll")]
        public static extern bool ResetEvent(IntPtr eventHandle);

        [DllImport("kernel32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        public static extern bool CloseHandle(IntPtr handle);
    }
}
