/*
 * A WPF control that hosts one WPF element or WinForms control and answers custom window messages
 * from a remote parent window. WndHook has the HwndSourceHook signature. It answers a resize query
 * by measuring against a packed width and height constraint and returning the desired size packed
 * the same way, records the parent handle from an identify message, and moves focus into the
 * content on a focus message. MeasureOverride reports a WinForms child's own pixel size until the
 * layout settles, and normal WPF measuring takes over after that.
 */
using System;
using System.Windows.Forms;
using System.Windows.Input;
using System.Windows.Interop;
using Fdt.FrameComponent.Utilities;
using WinformsHost = System.Windows.Forms.Integration.WindowsFormsHost;
using DrawingSize = System.Drawing.Size;
using UIElement = System.Windows.UIElement;
using WindowsSize = System.Windows.Size;

namespace Fdt.ClrExtension.Common.HostProcess
{
    public partial class WpfHost
    {
        const int UM_HOSTRESIZE = Messages.Constants.WM_USER + 1;
        const int UM_HOSTIDENTIFY = Messages.Constants.WM_USER + 2;
        /// <summary>
        /// UM_HOSTFOCUS goes both ways: when received, it focuses the child here;
        /// MoveFocusToRemoteParentWindow also sends it to the remote parent.
        /// </summary>
        const int UM_HOSTFOCUS = Messages.Constants.WM_USER + 3;

        public WpfHost(HwndSource hwndSource)
        {
            InitializeComponent();

            Background = System.Windows.SystemColors.ControlBrush;
            _hwndSource = hwndSource;
        }
        
        /// <summary>
        /// True once the window has a nonzero width equal to the desired width, both truncated to
        /// whole units; for example, an ActualWidth of 400.6 and a DesiredSize width of 400.2 both
        /// become 400 and match.
        /// </summary>
        private bool IsSizeInitialized
        {
            get
            {
                int windowWidth = (int)ActualWidth;

                if (windowWidth == 0)
                {
                    return false;
                }

                int contentWidth = (int)DesiredSize.Width;

                return windowWidth == contentWidth;
            }
        }

        public void SetContent(Object content)
        {
            var wpfContent = content as UIElement;

            if (wpfContent == null)
            {
                var winFormsContent = content as Control;
                
                if (winFormsContent != null)
                {
                    var containerControl = winFormsContent as ContainerControl;

                    if (containerControl != null)
                    {
                        // Dpi mode makes the container scale by display DPI instead of font size.
                        containerControl.AutoScaleMode = AutoScaleMode.Dpi;
                    }

                    wpfContent = new WinformsHost() { Child = winFormsContent };
                    // Kept so MeasureOverride can use its pixel size and FocusChildControl can
                    // focus it.
                    _winFormsContent = winFormsContent;
                }
            }

            if (wpfContent != null)
            {
                var element = wpfContent as System.Windows.FrameworkElement;

                if (element != null)
                {
                    // NaN means Auto, so any fixed size on the element is dropped and it sizes to
                    // its content and container.
                    element.Width = System.Double.NaN;
                    element.Height = System.Double.NaN;
                }

                _wpfContent = wpfContent;
            }

            ContentHost.Children.Add(wpfContent);
        }

        public IntPtr WndHook(IntPtr hwnd, int msg, IntPtr wparam, IntPtr lparam, ref bool handled)
        {
            var result = IntPtr.Zero;

            switch (msg)
            {
                case UM_HOSTRESIZE:
                    {
                        var size = IntPtrToSizeConstraint(lparam);
                        Measure(size);
                        // The packed size is returned as the message result, so the sender gets
                        // the desired size back from a single SendMessage.
                        result = SizeToIntPtr(DesiredSize);

                        handled = true;
                        break;
                    }

                case UM_HOSTFOCUS:
                    {
                        FocusChildControl();
                        handled = true;
                        break;
                    }

                case UM_HOSTIDENTIFY:
                    {
                        // The wParam carries the remote parent's window handle; until this message
                        // arrives, the handle is zero.
                        _hwndRemoteParent = wparam;
                        handled = true;
                        break;
                    }
                default:
                    {
                        handled = false;
                        break;
                    }
            }

            return result;
        }

        public void MoveFocusToRemoteParentWindow()
        {
            NativeMethods.SendMessage(_hwndRemoteParent, (uint)UM_HOSTFOCUS, IntPtr.Zero, IntPtr.Zero);
        }

        protected override WindowsSize MeasureOverride(WindowsSize constraint)
        {
            if (_winFormsContent != null)
            {
                // Once the sizes match, the reference is cleared, so from then on every measure
                // uses normal WPF layout.
                if (IsSizeInitialized)
                {
                    _winFormsContent = null;
                }
                else
                {
                    DrawingSize size = _winFormsContent.Size;

                    // The WinForms size is in device pixels and is converted to device-independent
                    // units for WPF layout.
                    return GuiConverter.PixelToDip(size);
                }
            }

            return base.MeasureOverride(constraint);
        }

        private static IntPtr SizeToIntPtr(WindowsSize size)
        {
            // Width goes in the low 16 bits and height in the high 16 bits, each truncated and
            // masked; for example, 300x200 packs to 0x00C8012C.
            int lParam = (int)size.Width & 0xffff;
            lParam = lParam | (((int)size.Height & 0xffff) << 16);

            return new IntPtr(lParam);
        }

        private static WindowsSize IntPtrToSizeConstraint(IntPtr ptr)
        {
            long ptrValue = ptr.ToInt64();

            int width = (int)(ptrValue & 0xffff);
            // Uses the same layout as SizeToIntPtr, and 0xffff in either half means no limit; for
            // example, 0xFFFF0190 limits the width to 400 and leaves the height infinite.
            int height = (int)((ptrValue & 0xffff0000) >> 16);

            var size = new WindowsSize(width == 0xffff ? Double.PositiveInfinity : width, height == 0xffff ? Double.PositiveInfinity : height);

            return size;
        }

        private void FocusChildControl()
        {
            // The hosting HWND is brought to the foreground and given Win32 keyboard focus before
            // WPF focus moves inside the content.
            NativeMethods.SetForegroundWindow(_hwndSource.Handle);
            NativeMethods.SetFocus(_hwndSource.Handle);

            if (_wpfContent != null)
            {
                // Moves focus to the first focusable element inside the content. For WinForms
                // content this is the WindowsFormsHost wrapper, because _wpfContent is set to that
                // wrapper.
                _wpfContent.MoveFocus(new TraversalRequest(FocusNavigationDirection.First));
            }
            else if (_winFormsContent != null)
            {
                _winFormsContent.Focus();
            }
        }

        private readonly HwndSource _hwndSource;
        private Control _winFormsContent;
        private UIElement _wpfContent;
        private IntPtr _hwndRemoteParent;
    }
}
