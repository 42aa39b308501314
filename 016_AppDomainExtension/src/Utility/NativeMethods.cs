/*
 * Declares user32 window functions through platform invoke, used to reparent, position, restyle,
 * focus and message windows.
 */
using System;
using System.Runtime.InteropServices;

namespace AppDomainExtension.Utility
{
    /// <summary>
    /// The user32 functions the hosting of a UI function's window across domains uses.
    /// </summary>
    internal static class NativeMethods
    {
        /// <summary>
        /// CharSet.Auto selects the wide entry point on Unicode systems; the IntPtr returned is the
        /// message's own result.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        internal static extern IntPtr SendMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);

        [DllImport("user32.dll")]
        internal static extern IntPtr SetFocus(IntPtr hWnd);

        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool SetForegroundWindow(IntPtr hWnd);

        [DllImport("user32.dll")]
        internal static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);

        /// <summary>
        /// Writes a 32-bit value at the offset nIndex selects and returns the previous value, or
        /// zero on failure.
        /// </summary>
        [DllImport("user32.dll")]
        internal static extern int SetWindowLong(IntPtr hWnd, int nIndex, uint dwNewLong);

        /// <summary>
        /// The uFlags bits choose which of position, size and z-order are applied, so a call can
        /// move a window without resizing it.
        /// </summary>
        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        internal static extern bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int x, int y, int cx, int cy, uint uFlags);
    }
}
