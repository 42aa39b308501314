/*
 * Declares the native Windows functions the runtime calls through platform invoke, and WinMsg, a
 * managed copy of the Win32 MSG record that PeekMessage fills and TranslateMessage and
 * DispatchMessage read back by reference. The classes hold no state; each entry only binds a
 * signature to an export of user32, kernel32 or shell32, so a call fails with DllNotFoundException
 * or EntryPointNotFoundException when these libraries are missing.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace MelmeNix.Runtime.Utilities.Native
{
    /// <summary>A Windows message (MSG).</summary>
    [StructLayout(LayoutKind.Sequential)]
    internal struct WinMsg
    {
        /// <summary>
        /// With sequential layout the marshaller lays fields out in declaration order, so this
        /// order must stay that of MSG; the IntPtr fields take 4 or 8 bytes depending on the
        /// process.
        /// </summary>
        public IntPtr hwnd;
        public uint message;
        public IntPtr wParam;
        public IntPtr lParam;
        public uint time;
        /// <summary>
        /// ptX and ptY take the place of the POINT member of MSG, which is two 32-bit integers, so
        /// the layout is the same.
        /// </summary>
        public int ptX;
        public int ptY;

        /// <summary>PeekMessage: remove the message from the queue.</summary>
        public const uint PM_REMOVE = 1;

        /// <summary>MsgWaitForMultipleObjects: the first handle was signalled.</summary>
        public const uint WAIT_OBJECT_0 = 0;
    }

    /// <summary>Functions of user32.dll (Windows only).</summary>
    internal static class User32
    {
        /// <summary>
        /// A result of WAIT_OBJECT_0 plus nCount means input of the wake mask is waiting in the
        /// queue rather than a handle being signalled.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern uint MsgWaitForMultipleObjects(uint nCount, IntPtr[] pHandles, bool bWaitAll, uint dwMilliseconds, uint dwWakeMask);

        /// <summary>
        /// Returns false when no message is waiting; the record is meaningful only on true.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern bool PeekMessage(out WinMsg lpMsg, IntPtr hWnd, uint wMsgFilterMin, uint wMsgFilterMax, uint wRemoveMsg);

        [DllImport("user32.dll")]
        public static extern bool TranslateMessage(ref WinMsg lpMsg);

        [DllImport("user32.dll")]
        public static extern IntPtr DispatchMessage(ref WinMsg lpMsg);

        /// <summary>
        /// The two overloads differ only in the type of msg, so callers can pass int or uint
        /// constants without a cast; both marshal as the same 32-bit value.
        /// </summary>
        [DllImport("user32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam);

        [DllImport("user32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);

        [DllImport("user32.dll")]
        public static extern IntPtr SetFocus(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern bool SetForegroundWindow(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);

        [DllImport("user32.dll")]
        public static extern uint SetWindowLong(IntPtr hWnd, int nIndex, uint dwNewLong);

        [DllImport("user32.dll")]
        public static extern bool IsProcessDPIAware();

        [DllImport("user32.dll")]
        public static extern bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int x, int y, int cx, int cy, uint uFlags);
    }

    /// <summary>Functions of kernel32.dll (Windows only).</summary>
    internal static class Kernel32
    {
        /// <summary>
        /// A null name makes an unnamed event; the returned handle is owned by the caller and must
        /// be released with CloseHandle.
        /// </summary>
        [DllImport("kernel32.dll", CharSet = CharSet.Unicode)]
        public static extern IntPtr CreateEvent(IntPtr lpEventAttributes, bool bManualReset, bool bInitialState, string lpName);

        [DllImport("kernel32.dll")]
        public static extern bool SetEvent(IntPtr hEvent);

        [DllImport("kernel32.dll")]
        public static extern bool ResetEvent(IntPtr hEvent);

        [DllImport("kernel32.dll")]
        public static extern bool CloseHandle(IntPtr hObject);

        /// <summary>
        /// wow64Process is true for a 32-bit process running on 64-bit Windows.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern bool IsWow64Process(IntPtr hProcess, out bool wow64Process);
    }

    /// <summary>Functions of shell32.dll (Windows only).</summary>
    internal static class NativeApis
    {
        /// <summary>
        /// pszPath needs a capacity of at least 260 characters; the result is an HRESULT, zero on
        /// success.
        /// </summary>
        [DllImport("shell32.dll", CharSet = CharSet.Unicode)]
        public static extern int SHGetFolderPath(IntPtr hwndOwner, int nFolder, IntPtr hToken, uint dwFlags, StringBuilder pszPath);
    }
}
