using System;
using System.Runtime.InteropServices;

namespace MelmeNix.Runtime.Utilities.Native
{
    /// <summary>Functions of shcore.dll the FDT 1.2 runtime calls (Windows 8.1 and later).</summary>
    internal static class Shcore
    {
        [DllImport("shcore.dll")]
        private static extern int GetProcessDpiAwareness(IntPtr hprocess, out ProcessDpiAwareness value);

        /// <summary>The DPI awareness of this process; false where shcore.dll or the call fails.</summary>
        public static bool SafeGetProcessDpiAwareness(out ProcessDpiAwareness dpiAwareness)
        {
            dpiAwareness = ProcessDpiAwareness.ProcessDpiUnaware;
            try
            {
                return GetProcessDpiAwareness(IntPtr.Zero, out dpiAwareness) == 0;
            }
            catch (DllNotFoundException)
            {
                return false;
            }
            catch (EntryPointNotFoundException)
            {
                return false;
            }
        }
    }
}
