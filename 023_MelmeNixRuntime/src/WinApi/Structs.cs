/*
 * Managed layouts of the Win32 MSG and POINT structures, filled by User32WinApi.PeekMessage.
 */
namespace MelmeNix.Runtime.WinApi
{
    using System.Drawing;
    using System;

    internal struct MSG
    {
        internal IntPtr HWnd;
        internal uint Message;
        internal uint WParam;
        internal int LParam;
        internal uint Time;
        internal POINT Point;
    }

    internal struct POINT
    {
        internal int X;

        internal int Y;
    }
}
