/*
 * Declares the user32 and shcore entry points for window parenting, focus, z-order, messages,
 * window styles and DPI awareness. The public-facing ones are bare P/Invoke declarations that
 * report failure through their return values. GetProcessDpiAwareness is private and reached
 * through SafeGetProcessDpiAwareness, which also absorbs a missing DLL or entry point.
 */
namespace Fdt.ClrExtension.Common
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The user32/shcore functions the surrogate client and the host process call.
    /// </summary>
    internal static class NativeMethods
    {
        /// <summary>
        /// These are the numeric values shcore's DPI awareness functions pass and return, so the
        /// numbers must stay as they are.
        /// </summary>
        internal enum ProcessDpiAwareness
        {
            DpiUnaware = 0,
            SystemDpiAware = 1,
            PerMonitorDpiAware = 2
        }

        [DllImport("user32.dll")]
        internal static extern IntPtr GetParent(IntPtr hWnd);

        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool BringWindowToTop(IntPtr hWnd);

        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool IsProcessDPIAware();

        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool SetProcessDPIAware();

        /// <summary>
        /// Returns an HRESULT, 0 on success. Unlike the safe getter, it throws DllNotFoundException
        /// where shcore.dll is absent.
        /// </summary>
        [DllImport("shcore.dll")]
        internal static extern int SetProcessDpiAwareness(ProcessDpiAwareness value);

        [DllImport("shcore.dll")]
        private static extern int GetProcessDpiAwareness(IntPtr hProcess, out ProcessDpiAwareness value);

        /// <summary>
        /// Reads the DPI awareness of this process; false where shcore.dll or the call fails.
        /// </summary>
        internal static bool SafeGetProcessDpiAwareness(out ProcessDpiAwareness awareness)
        {
            // Set before the call so the out value is defined on the exception paths.
            awareness = ProcessDpiAwareness.DpiUnaware;
            try
            {
                // IntPtr.Zero asks about the current process. Any nonzero HRESULT gives false,
                // with awareness then whatever the call left.
                return GetProcessDpiAwareness(IntPtr.Zero, out awareness) == 0;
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

        /// <summary>
        /// PostMessage queues the message and returns at once. SendMessage, below, waits until the
        /// target window's procedure has handled it.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool PostMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        internal static extern IntPtr SendMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);

        [DllImport("user32.dll")]
        internal static extern IntPtr SetFocus(IntPtr hWnd);

        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool SetForegroundWindow(IntPtr hWnd);

        [DllImport("user32.dll")]
        internal static extern int SetWindowLong(IntPtr hWnd, int nIndex, uint dwNewLong);

        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int x, int y, int cx, int cy, uint uFlags);
    }
}
