using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interop;

using MelmeNix.Runtime.Utilities.Native;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager.Internal
{
    internal class HostWindow : HwndHost, IKeyboardInputSink
    {
        private readonly IntPtr _hWndHost;
        private IntPtr _hWndHostParent;
        private HwndSource _hSourceMainWindow;

        public HostWindow(IntPtr hWndHost)
        {
            _hWndHost = hWndHost;
        }

        bool IKeyboardInputSink.TabInto(TraversalRequest request)
        {
            if (request == null)
            {
                return true;
            }

            BroadcastTabInto();

            return true;
        }

        protected override void Dispose(bool disposing)
        {
            if (_hSourceMainWindow != null)
            {
                _hSourceMainWindow.RemoveHook(SourceMainWindowWndProc);
                _hSourceMainWindow = null;
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// When overridden in a derived class, creates the window to be hosted.
        /// </summary>
        /// <returns>
        /// The handle for the child Win32 window to create.
        /// </returns>
        /// <param name="hwndParent">The parent window of the window being hosted.</param>
        protected override HandleRef BuildWindowCore(HandleRef hwndParent)
        {
            // Add the Surrogate Child Window to the Host Window as a parent.
            User32.SetParent(_hWndHost, hwndParent.Handle);

            // The main window is hooked so that the surrogate's tab-into message can move focus
            // back to the WPF side.
            var window = Application.Current?.MainWindow;

            if (window != null)
            {
                _hSourceMainWindow = (HwndSource)PresentationSource.FromDependencyObject(window);

                if (_hSourceMainWindow != null)
                {
                    _hSourceMainWindow.AddHook(SourceMainWindowWndProc);
                    // The parent handle is stored only when the hook was installed, so with no
                    // main window it stays zero in measure and focus calls.
                    _hWndHostParent = hwndParent.Handle;
                }
            }

            // Return a HandleRef for the window that was created:
            return new HandleRef(this, _hWndHost);
        }

        /// <summary>
        /// When overridden in a derived class, destroys the hosted window.
        /// </summary>
        /// <param name="hwnd">The handle to the child Win32 window.</param>
        protected override void DestroyWindowCore(HandleRef hwnd)
        {
        }

        /// <summary>
        /// Provides the container the desired size of an element.
        /// </summary>
        /// <param name="constraint"></param>
        /// <returns>Dimensions of the HostWindow</returns>
        protected override Size MeasureOverride(Size constraint)
        {
            // Infinite constraints become 0xFFFF, the largest value that fits a 16-bit word.
            // Finite values are truncated to int and are expected to fit 16 bits.
            var width = double.IsPositiveInfinity(constraint.Width) ? 0xFFFF : (int)constraint.Width;
            var height = double.IsPositiveInfinity(constraint.Height) ? 0xFFFF : (int)constraint.Height;

            // Packs width in the low word and height in the high word. For example 300x200 gives
            // 0x00C8012C.
            var newLparamMeasureMsg = width;
            newLparamMeasureMsg |= (height & 0xFFFF) << 16;

            // The first message passes the parent handle to the surrogate window, and the second
            // asks for its desired size in the same packed form.
            User32.SendMessage(_hWndHost, 1026u, _hWndHostParent, new IntPtr(newLparamMeasureMsg));
            var msgSize = User32.SendMessage(_hWndHost, 1025u, IntPtr.Zero, new IntPtr(newLparamMeasureMsg));
            var size = msgSize.ToInt32();

            var msgSizeWidth = size & 0xFFFF;
            // Unpacks the reply: low word is width, high word is height. With a reply of
            // 0x00C8012C that gives 300 and 200.
            var msgSizeHeight = (int)(size & 0xFFFF0000L) >> 16;

            // When the measure message could not be handled, the msg size is zero or negative.
            if (msgSizeWidth <= 0 || msgSizeHeight <= 0)
            {
                return base.MeasureOverride(constraint);
            }

            // Clamped to the constraint so the hosted window never asks for more than it was
            // offered.
            return new Size(Math.Min(msgSizeWidth, constraint.Width), Math.Min(msgSizeHeight, constraint.Height));
        }

        private IntPtr SourceMainWindowWndProc(IntPtr wnd, int msg, IntPtr wParam, IntPtr lParam, ref bool handled)
        {
            // Message 1027 matches what BroadcastTabInto sends to the surrogate. When it comes
            // back to the main window, focus returns to the host parent.
            if (msg == 1027)
            {
                handled = true;

                User32.SetForegroundWindow(_hWndHostParent);
                User32.SetFocus(_hWndHostParent);

                CheckElementsFocus();

                return IntPtr.Zero;
            }

            handled = false;

            return IntPtr.Zero;
        }

        private void BroadcastTabInto()
        {
            User32.SendMessage(_hWndHost, 1027u, IntPtr.Zero, IntPtr.Zero);
        }

        /// <summary>
        /// Runs after the current message is processed. If any window has keyboard focus, the first
        /// window gets it; otherwise every window is activated.
        /// </summary>
        private void CheckElementsFocus()
        {
            Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, (Action) (() =>
                                        {
                                            if (Application.Current.Windows.OfType<Window>().Any(w => w.IsKeyboardFocusWithin))
                                            {
                                                foreach (var window in Application.Current.Windows.OfType<Window>())
                                                {
                                                    window.Focus();
                                                    return;
                                                }
                                            }

                                            foreach (var window in Application.Current.Windows.OfType<Window>())
                                            {
                                                window.Activate();
                                            }
                                        }));
        }
    }
}
