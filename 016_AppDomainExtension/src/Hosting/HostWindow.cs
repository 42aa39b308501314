/*
 * A WPF HwndHost that adopts a native child window created in another domain. BuildWindowCore
 * reparents that window under the parent WPF supplies and hooks the application main window's
 * message source. In that hook, a private tab message moves focus back to a button in the
 * enclosing UserControl. Sizing is negotiated by sending the child two private messages with the
 * WPF constraint packed into lParam. Tabbing into the host forwards focus with a further message,
 * and DestroyWindowCore removes the hook.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Threading;
using AppDomainExtension.Utility;

namespace AppDomainExtension.Hosting
{
    /// <summary>
    /// Displays the Win32Child HWND in HwndHost.
    /// 
    /// This hosting class derives from HwndHost so that it can be
    /// hosted inside WPF.  It accepts an HWND of a window that's
    /// bound to a remote AppDomain and makes it available for WPF
    /// code to use as it would any Win32 Window.
    /// </summary>
    internal class HostWindow : HwndHost, IKeyboardInputSink
    {
        /// <summary>
        /// Private message ids: WmTabToNextControl is received in WndHook from the main window's
        /// message stream, and the other three are sent to the remote child.
        /// </summary>
        private const int WmTabToNextControl = 0x0403;
        private const uint WmGetPreferredSize = 0x0401;
        private const uint WmMeasureOverride = 0x0402;
        private const uint WmSetFocus = 0x0403;

        /// <summary>
        /// The window belongs to the remote domain. This host only reparents it and never destroys
        /// it.
        /// </summary>
        private readonly IntPtr _hwndRemoteChild;
        /// <summary>
        /// Set only when the hook is installed; otherwise it stays zero, and zero is then sent as
        /// wParam in MeasureOverride.
        /// </summary>
        private IntPtr _hwndParentWindow;
        private HwndSource _hookedSource;

        public HostWindow(IntPtr hwndRemoteChild)
        {
            _hwndRemoteChild = hwndRemoteChild;
        }

        /// <summary>
        /// A null request reports success without moving focus. Otherwise focus is handed to the
        /// remote child, and the method always returns true.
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

        /// <summary>
        /// Runs for every message on the main window. Only WmTabToNextControl is handled: the
        /// parent is brought to the foreground and focused, and then a focus move to a button is
        /// queued.
        /// </summary>
        public IntPtr WndHook(IntPtr hwnd, int msg, IntPtr wparam, IntPtr lparam, ref bool handled)
        {
            if (msg == WmTabToNextControl)
            {
                handled = true;                
                NativeMethods.SetForegroundWindow(_hwndParentWindow);
                NativeMethods.SetFocus(_hwndParentWindow);
                SetFocusToActionArea();
                return IntPtr.Zero;
            }
            handled = false;
            return IntPtr.Zero;
        }

        /// <summary>
        /// Reparents the remote window under the WPF parent. The hook is installed only when an
        /// application and a main window exist, and the handle is returned with this host as its
        /// wrapper.
        /// </summary>
        protected override HandleRef BuildWindowCore(HandleRef hwndParent)
        {
            NativeMethods.SetParent(_hwndRemoteChild, hwndParent.Handle);


            if ((Application.Current != null) &&
                (Application.Current.MainWindow != null))
            {
                var hwndSource = (HwndSource)PresentationSource.FromDependencyObject(Application.Current.MainWindow);
                if (hwndSource != null)
                {
                    hwndSource.AddHook(WndHook);
                    _hookedSource = hwndSource;
                    _hwndParentWindow = hwndParent.Handle;
                }
            }
            

            return new HandleRef(this, _hwndRemoteChild);
        }

        /// <summary>
        /// Removes the main window hook; the child HWND belongs to the remote domain and is not destroyed
        /// here.
        /// </summary>
        protected override void DestroyWindowCore(HandleRef hwnd)
        {
            if (_hookedSource != null)
            {
                _hookedSource.RemoveHook(WndHook);
                _hookedSource = null;
            }
        }

        protected override Size MeasureOverride(Size constraint)
        {
            // An infinite constraint becomes 0xFFFF; a finite one is truncated to int.
            int requestedWidth = double.IsPositiveInfinity(constraint.Width) ? 0xFFFF : (int)constraint.Width;
            int requestedHeight = double.IsPositiveInfinity(constraint.Height) ? 0xFFFF : (int)constraint.Height;

            // Width sits in the low word and height in the high word. Example: 300x200 gives 300 |
            // (200 << 16) = 0x00C8012C.
            int lParamRequestedSize = requestedWidth;
            lParamRequestedSize |= (requestedHeight & 0xFFFF) << 16;
            NativeMethods.SendMessage(_hwndRemoteChild, WmMeasureOverride, _hwndParentWindow, (IntPtr)lParamRequestedSize);

            // The reply uses the same packing: the low 16 bits are the width and the high 16 bits
            // are the height.
            IntPtr preferedSize = NativeMethods.SendMessage(_hwndRemoteChild, WmGetPreferredSize, IntPtr.Zero, (IntPtr)lParamRequestedSize);
            var preferedWidth = preferedSize.ToInt32() & 0xFFFF;
            var preferedHeight = (int)(preferedSize.ToInt32() & 0xFFFF0000) >> 16;

            // A zero or negative width or height in the reply falls back to the base measurement.
            if ((preferedWidth <= 0) || (preferedHeight <= 0))
            {
                return base.MeasureOverride(constraint);
            }

            // Important:
            // HwndHosts must have a defined size. Therefore we have to limit the maximum size to the constraint.
            return new Size(Math.Min(preferedWidth, constraint.Width), Math.Min(preferedHeight, constraint.Height));
        }

        /// <summary>
        /// Depth-first search in child order that checks each child before descending into it, and
        /// returns the first match or null.
        /// </summary>
        private static T GetChildOfType<T>(DependencyObject depObj) where T : DependencyObject
        {
            if (depObj == null) return null;

            for (var i = 0; i < VisualTreeHelper.GetChildrenCount(depObj); i++)
            {
                var child = VisualTreeHelper.GetChild(depObj, i);

                var result = (child as T) ?? GetChildOfType<T>(child);
                if (result != null) return result;
            }
            return null;
        }

        /// <summary>
        /// SendMessage is synchronous, so this returns after the child has handled the message.
        /// </summary>
        private void SetFocusToRemoteChild()
        {
            NativeMethods.SendMessage(_hwndRemoteChild, WmSetFocus, IntPtr.Zero, IntPtr.Zero);
        }

        /// <summary>
        /// Queued on the dispatcher. It walks up to the nearest UserControl ancestor and focuses
        /// the first Button found depth-first beneath it, doing nothing if there is none.
        /// </summary>
        private void SetFocusToActionArea()
        {
            Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.Normal ,
                                                        (Action)
                                                        (() =>
                                                        {

                                                            Thread.Sleep(100); // A little hack to enforce that everything else has been processed
                                                            //until we can set focus.

                                                            var parent = VisualTreeHelper.GetParent(this) as FrameworkElement;
                                                            while (parent != null && !(parent is UserControl))
                                                            {
                                                                parent = VisualTreeHelper.GetParent(parent) as FrameworkElement;
                                                            }
                                                            if (parent != null)
                                                            {
                                                                var actionControl = GetChildOfType<Button>(parent);
                                                                if (actionControl != null)
                                                                {
                                                                    actionControl.Focus();
                                                                }
                                                            }
                                                        }));
        }
    }
}
