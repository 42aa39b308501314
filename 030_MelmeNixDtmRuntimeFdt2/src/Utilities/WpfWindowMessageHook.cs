using System;
using System.Windows;
using System.Windows.Interop;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Hooks the message loop of a WPF window; while <see cref="UsingFilter"/> is set, keyboard and mouse input to the
    /// window is swallowed.
    /// </summary>
    internal sealed class WpfWindowMessageHook
    {
        private const int KeyFirst = 0x100;
        private const int KeyLast = 0x108;
        private const int MouseFirst = 0x200;
        private const int MouseLast = 0x20A;

        public WpfWindowMessageHook(Window window)
        {
            var source = HwndSource.FromHwnd(new WindowInteropHelper(window).Handle);
            if (source != null)
            {
                source.AddHook(Hook);
            }
        }

        public bool UsingFilter { get; set; }

        private IntPtr Hook(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam, ref bool handled)
        {
            if (UsingFilter && ((msg >= KeyFirst && msg <= KeyLast) || (msg >= MouseFirst && msg <= MouseLast)))
            {
                handled = true;
            }

            return IntPtr.Zero;
        }
    }
}
