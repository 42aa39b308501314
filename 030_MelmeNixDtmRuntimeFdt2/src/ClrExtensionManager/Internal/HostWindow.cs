/*
 * Embeds an existing native window in a WPF layout through HwndHost and bridges sizing and
 * keyboard focus between the two with three private window messages. BuildWindowCore reparents the
 * hosted window and hooks the application's main window, so a redirected-key message there moves
 * WPF focus onward. TabInto sends that same message into the hosted window when focus arrives.
 * Measuring passes the available size to the hosted window and asks it for a preferred size.
 * Dispose removes the hook before the base class tears down.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interop;
using MelmeNix.Runtime.Utilities.Native;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager.Internal
{
    internal class HostWindow : HwndHost, IKeyboardInputSink
    {
        /// <summary>
        /// These are private messages just above WM_USER (1024). The hosted window's side of the
        /// exchange has to use the same numbers.
        /// </summary>
        private const uint WM_GETPREFERREDDIMENSIONS = 1025;
        private const uint WM_SETDIMENSIONS = 1026;
        private const uint WM_REDIRECTEDKEY = 1027;

        private readonly IntPtr mHostedHwnd;
        private IntPtr mParentHwnd;
        private HwndSource mParentSource;

        public HostWindow(IntPtr hostedHwnd)
        {
            mHostedHwnd = hostedHwnd;
        }

        #region IKeyboardInputSink
        bool IKeyboardInputSink.TabInto(TraversalRequest request)
        {
            if (request == null)
            {
                // A null request still reports focus as accepted, but without signalling the
                // hosted window.
                return true;
            }

            SendKeySelect();
            return true;
        }
        #endregion IKeyboardInputSink

        protected override void Dispose(bool disposing)
        {
            // The hook is only added when a main window source existed, so its removal is
            // conditional too.
            if (mParentSource != null)
            {
                mParentSource.RemoveHook(HandleKeyMessage);
                mParentSource = null;
            }

            base.Dispose(disposing);
        }

        protected override HandleRef BuildWindowCore(HandleRef hwndParent)
        {
            User32.SetParent(mHostedHwnd, hwndParent.Handle);

            if (Application.Current != null && Application.Current.MainWindow != null)
            {
                // The hook goes on the main window's source, not on hwndParent, so it sees
                // WM_REDIRECTEDKEY arriving at the main window. mParentHwnd stays zero when no
                // such source exists.
                mParentSource = (HwndSource)HwndSource.FromDependencyObject(Application.Current.MainWindow);
                if (mParentSource != null)
                {
                    mParentSource.AddHook(HandleKeyMessage);
                    mParentHwnd = hwndParent.Handle;
                }
            }

            return new HandleRef(this, mHostedHwnd);
        }

        /// <summary>
        /// Left empty, so the hosted window is not destroyed together with this host.
        /// </summary>
        protected override void DestroyWindowCore(HandleRef hwnd)
        {
        }

        protected override Size MeasureOverride(Size availableSize)
        {
            var x = double.IsPositiveInfinity(availableSize.Width) ? ushort.MaxValue : (int)availableSize.Width;
            var y = double.IsPositiveInfinity(availableSize.Height) ? ushort.MaxValue : (int)availableSize.Height;
            // Width goes in the low word and height in the high word, with an infinite size sent
            // as 65535. For example, 300 by 200 gives 300 | (200 << 16) = 13107500.
            var lParam = x | ((y & ushort.MaxValue) << 16);

            User32.SendMessage(mHostedHwnd, WM_SETDIMENSIONS, mParentHwnd, new IntPtr(lParam));

            // The reply carries the preferred width in the low word and the height in the high
            // word. 0x00C80190 decodes to 400 by 200, and with 300 by 500 available the result is
            // 300 by 200.
            var preferredDimensions = User32.SendMessage(mHostedHwnd, WM_GETPREFERREDDIMENSIONS, IntPtr.Zero, new IntPtr(lParam));
            var prefX = (int)((preferredDimensions.ToInt32() & 0xffffu));
            var prefY = (int)(preferredDimensions.ToInt32() & 0xffff0000L) >> 16;

            // A zero or negative preferred dimension falls back to the default HwndHost measure.
            if (prefX > 0 && prefY > 0)
            {
                return new Size(Math.Min(prefX, availableSize.Width), Math.Min(prefY, availableSize.Height));
            }

            return base.MeasureOverride(availableSize);
        }

        private IntPtr HandleKeyMessage(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam, ref bool handled)
        {
            if (msg == WM_REDIRECTEDKEY)
            {
                // Only WM_REDIRECTEDKEY is marked handled; every other message continues to the
                // main window's normal processing.
                handled = true;
                User32.SetForegroundWindow(mParentHwnd);
                User32.SetFocus(mParentHwnd);
                // Reactivates the parent window and then queues the focus move on the dispatcher
                // instead of running it inside the hook. Focus goes to the element after this
                // host.
                TabOutward();
                return IntPtr.Zero;
            }

            handled = false;
            return IntPtr.Zero;
        }

        private void SendKeySelect()
        {
            User32.SendMessage(mHostedHwnd, WM_REDIRECTEDKEY, IntPtr.Zero, IntPtr.Zero);
        }

        private void TabOutward()
        {
            Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(
                                                                                                               delegate
                                                                                                               {
                                                                                                                   var request = new TraversalRequest(FocusNavigationDirection.Next);
                                                                                                                   MoveFocus(request);
                                                                                                               }));
        }
    }
}
