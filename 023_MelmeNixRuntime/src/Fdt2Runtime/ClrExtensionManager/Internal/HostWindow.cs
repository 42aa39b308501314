/*
 * Embeds a native child window owned by other code inside a WPF layout and relays sizing and focus
 * between the two through custom window messages. Building the host reparents the child and hooks
 * the application's main window so a message from the child can send focus back into WPF.
 * Measuring sends the child its parent handle and the available size, and uses the child's reply
 * as the desired size when it is positive.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media;
using Fdt.FrameComponent.Utilities.NativeMethods;

namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager.Internal
{
    internal class HostWindow : HwndHost, IKeyboardInputSink
    {
        /// <summary>
        /// Custom message numbers the child window is expected to answer; 1027 is used both to send
        /// focus into the child and, as received on the main window, to hand focus back.
        /// </summary>
        private const uint WM_TESTMEASURE = 1025;
        private const uint WM_SETPARENT = 1026;
        private const uint WM_SETINITIALTOPNODE = 1027;
        private const int WM_GETINITIALTOPNODE = 1027;

        /// <summary>
        /// The hosted window handle; DestroyWindowCore does nothing, so this host never destroys
        /// it.
        /// </summary>
        private readonly IntPtr _hwndRemoteChild;
        private IntPtr _hwndParentWindow;
        private HwndSource _mainWindowSource;

        public HostWindow(IntPtr hwndRemoteChild)
        {
            _hwndRemoteChild = hwndRemoteChild;
        }

        /// <summary>
        /// A null request is still reported as handled; otherwise focus is handed to the child by
        /// sending it message 1027.
        /// </summary>
        bool IKeyboardInputSink.TabInto(TraversalRequest request)
        {
            if (request == null)
            {
                return true;
            }

            SetFocusToRemoteChild();
            return true;
        }

        protected override void Dispose(bool disposing)
        {
            if (_mainWindowSource != null)
            {
                // The hook is attached to the application's main window, so it must be removed or
                // that window keeps calling into this disposed host.
                _mainWindowSource.RemoveHook(WndHook);
                _mainWindowSource = null;
            }

            base.Dispose(disposing);
        }

        protected override HandleRef BuildWindowCore(HandleRef hwndParent)
        {
            // Reparents the external window under the WPF-provided parent before WPF starts
            // treating it as this host's window.
            User32.SetParent(_hwndRemoteChild, hwndParent.Handle);
            
            // get the top parent window for message handling
            if (null != Application.Current && null != Application.Current.MainWindow)
            {
                _mainWindowSource = (HwndSource)PresentationSource.FromDependencyObject(Application.Current.MainWindow);
                if (null != _mainWindowSource)
                {
                    _mainWindowSource.AddHook(WndHook);
              
                    // The parent handle is recorded only when the hook was attached, so with no
                    // main window MeasureOverride and WndHook see IntPtr.Zero.
                    _hwndParentWindow = hwndParent.Handle;
                }
            }

            return new HandleRef(this, _hwndRemoteChild);
        }

        protected override void DestroyWindowCore(HandleRef hwnd)
        {
        }

        protected override Size MeasureOverride(Size constraint)
        {
            // Infinite constraints become 65535, the largest value a 16-bit half can hold.
            int cx = double.IsPositiveInfinity(constraint.Width) ? 65535 : (int)constraint.Width;
            int cy = double.IsPositiveInfinity(constraint.Height) ? 65535 : (int)constraint.Height;
            int constraintWh = cx;
            // Packs width in the low 16 bits and height in the high 16 bits; 800 by 600 gives
            // 0x02580320.
            constraintWh |= (cy & 65535) << 16;

            User32.SendMessage(_hwndRemoteChild, WM_SETPARENT, _hwndParentWindow, new IntPtr(constraintWh));
            // The child answers the measure message with its desired size packed the same way.
            var ret = User32.SendMessage(_hwndRemoteChild, WM_TESTMEASURE, IntPtr.Zero, new IntPtr(constraintWh));

            int iw = ret.ToInt32() & 65535;
            // A reply of 0x01F40190 gives iw 400 and ih 500; a reply with the top bit set yields a
            // negative height after the int cast and shift, which falls back to the base measure.
            int ih = (int)(ret.ToInt32() & 4294901760L) >> 16;
            if (iw > 0 && ih > 0)
            {
                // The reported size is clamped to the constraint, so the child never asks for more
                // than it was offered.
                return new Size(Math.Min(iw, constraint.Width), Math.Min(ih, constraint.Height));
            }

            return base.MeasureOverride(constraint);
        }

        /// <summary>
        /// Depth-first search that returns the first descendant of type T, checking each child
        /// before its own subtree and before later siblings; null input gives null.
        /// </summary>
        private static T GetChildOfType<T>(DependencyObject depObj) where T : DependencyObject
        {
            if (depObj == null)
            {
                return null;
            }

            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(depObj); i++)
            {
                var child = VisualTreeHelper.GetChild(depObj, i);

                var result = child as T ?? GetChildOfType<T>(child);
                if (result != null)
                {
                    return result;
                }
            }

            return null;
        }

        private IntPtr WndHook(IntPtr hwnd, int msg, IntPtr wparam, IntPtr lparam, ref bool handled)
        {
            switch (msg)
            {
                // Brings the WPF parent window forward and focused, then queues the move of focus
                // to a button in the surrounding UserControl.
                case WM_GETINITIALTOPNODE:
                    handled = true;
                    User32.SetForegroundWindow(_hwndParentWindow);
                    User32.SetFocus(_hwndParentWindow);
                    SetFocusToActionArea();

                    return IntPtr.Zero;
            }

            handled = false;
            return IntPtr.Zero;
        }

        private void SetFocusToRemoteChild()
        {
            User32.SendMessage(_hwndRemoteChild, WM_SETINITIALTOPNODE, IntPtr.Zero, IntPtr.Zero);
        }

        private void SetFocusToActionArea()
        {
            // The delay runs on the UI dispatcher thread, so that thread is blocked for 100 ms
            // before the search.
            Action act = () =>
            {
                // correct focus state
                System.Threading.Thread.Sleep(100);

                var frameworkElement = VisualTreeHelper.GetParent(this) as FrameworkElement;
                // Climbs the visual tree to the nearest UserControl ancestor; if there is none,
                // nothing is focused.
                while (frameworkElement != null && !(frameworkElement is UserControl))
                {
                    frameworkElement = VisualTreeHelper.GetParent(frameworkElement) as FrameworkElement;
                }

                if (frameworkElement != null)
                {
                    var button = GetChildOfType<Button>(frameworkElement);
                    if (button != null)
                    {
                        button.Focus();
                    }
                }
            };
            Application.Current.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, act);
        }
    }
}
