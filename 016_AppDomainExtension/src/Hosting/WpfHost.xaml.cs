/*
 * Hosts either WPF or Windows Forms content inside an HwndSource child window and answers three
 * custom window messages from the window it is embedded in: a size query, a focus request and the
 * parent's handle. The loader creates the HwndSource, builds this host with it, calls SetContent
 * once, then installs WndHook on the same HwndSource so those messages reach it. Sizes cross that
 * message boundary packed into one pointer-sized value, 16 bits per dimension. MeasureOverride
 * reports the Windows Forms control's own size until WPF layout first agrees with it, and Dispose
 * runs only on the application dispatcher thread.
 */
#define CODE_ANALYSIS

namespace AppDomainExtension.Hosting
{
    using System;
    using System.CodeDom.Compiler;
    using System.Diagnostics.CodeAnalysis;
    using System.Drawing;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Forms;
    using System.Windows.Forms.Integration;
    using System.Windows.Input;
    using System.Windows.Interop;
    using System.Windows.Threading;
    using Fdt.FrameComponent.Utilities;
    using Utility;
    using Application = System.Windows.Application;
    using Control = System.Windows.Forms.Control;
    using Size = System.Windows.Size;
    using SystemColors = System.Windows.SystemColors;

    /// <summary>
    ///   Interaction logic for WpfHost.xaml
    /// </summary>
    public partial class WpfHost : IDisposable
    {
        private readonly HwndSource _hwndSource;

        /// <summary>
        /// Handle of the embedding window, taken from WM_REMOTEPARENTWINDOWHANDLE; it stays zero
        /// until that message arrives and is the target of MoveFocusToRemoteParentWindow.
        /// </summary>
        private nint _hwndRemoteParent;

        /// <summary>
        /// Set only when SetContent wrapped a Windows Forms control; MeasureOverride reads its size
        /// and Dispose releases it.
        /// </summary>
        private Control _winFormsContent;

        private UIElement _wpfContent;

        public WpfHost(HwndSource hwndSource)
        {
            InitializeComponent();

            // the default background is transparent you can not click on it
            Background = SystemColors.ControlBrush;

            _hwndSource = hwndSource;
        }

        private bool IsSizeInitialized
        {
            get
            {
                // Both widths are truncated to whole units before comparing, so an actual width of
                // 300.7 against a desired width of 300.2 counts as equal; a zero actual width
                // means layout has not arranged the host yet.
                int actualWidth = (int)ActualWidth;

                if (actualWidth == 0)
                {
                    return false;
                }

                int desiredWidth = (int)DesiredSize.Width;

                return actualWidth == desiredWidth;
            }
        }

        private WindowsFormsHost _host;

        /// <summary>
        /// Latches once WPF layout has caught up with the Windows Forms size; after that
        /// MeasureOverride always defers to the base implementation.
        /// </summary>
        private bool _sizeInitialized;

        public void SetContent(object content)
        {
            // convert Windows Forms content to WPF UI content
            UIElement uiElementContent = content as UIElement;

            if (uiElementContent == null)
            {
                Control winFormsContent = content as Control;

                if (winFormsContent != null)
                {
                    var containerControl = winFormsContent as ContainerControl;

                    if (containerControl != null)
                    {
                        // configure behavior according to WPF UI
                        containerControl.AutoScaleMode = AutoScaleMode.Dpi;
                    }

                    // Kept in a field so Dispose can release the wrapper and detach its child.
                    _host = new WindowsFormsHost
                    {
                        Child = winFormsContent
                    };

                    uiElementContent = _host;

                    _winFormsContent = winFormsContent;
                }
            }

            if (uiElementContent != null)
            {
                var frameworkElement = uiElementContent as FrameworkElement;

                if (frameworkElement != null)
                {
                    // make WPF content expand to fill host DockPanel
                    frameworkElement.Width = double.NaN;
                    frameworkElement.Height = double.NaN;
                }

                // For Windows Forms content this is the WindowsFormsHost wrapper, so
                // FocusChildControl moves focus into the host by WPF traversal.
                _wpfContent = uiElementContent;
            }

            ContentHost.Children.Add(uiElementContent);
        }

        /// <summary>
        /// Installed as an HwndSource hook; setting handled to true stops further processing of the
        /// message, and the return value becomes the message result, which is zero except for the
        /// size query.
        /// </summary>
        public nint WndHook(nint hwnd, int msg, nint wparam, nint lparam, ref bool handled)
        {
            var result = IntPtr.Zero;

            switch (msg)
            {
                case WM_GETDESIREDSIZE:

                    // The lparam carries the available size; measuring against it updates
                    // DesiredSize, which is then packed into the message result.
                    var constraint = IntPtrToSizeConstraint(lparam);

                    Measure(constraint);

                    result = SizeToIntPtr(DesiredSize);

                    handled = true;

                    break;

                case WM_FOCUSCHILDCONTROL:

                    FocusChildControl();

                    handled = true;

                    break;

                case WM_REMOTEPARENTWINDOWHANDLE:

                    // The parent announces its own window handle in wparam so focus can later be
                    // handed back to it.
                    _hwndRemoteParent = wparam;

                    handled = true;

                    break;

                default:

                    handled = false;

                    break;
            }

            return result;
        }

        public void MoveFocusToRemoteParentWindow()
        {
            // Sends, synchronously, the same focus message id this host answers, to the stored
            // parent handle; the loader calls this when its input site reports that tabbing
            // finished.
            NativeMethods.SendMessage(_hwndRemoteParent, WM_FOCUSCHILDCONTROL, IntPtr.Zero, IntPtr.Zero);
        }

        /// <summary>
        /// Until the flag latches, Windows Forms content ignores the constraint and reports its
        /// control's pixel size converted to device independent units, so early layout passes use
        /// the control's own size.
        /// </summary>
        protected override Size MeasureOverride(Size constraint)
        {
            // check if size can be determined
            if (!_sizeInitialized && _winFormsContent != null)
            {
                // check first time the ActualWidth != 0 and the DesiredSize.Width == calculated ActualWidth
                if (IsSizeInitialized)
                {
                    _sizeInitialized = true;
                }
                else
                {
                    System.Drawing.Size desiredSize = _winFormsContent.Size;

                    return GuiConverter.PixelToDip(desiredSize);
                }
            }

            return base.MeasureOverride(constraint);
        }

        /// <summary>
        /// Each dimension is truncated to an int and masked to 16 bits, width low and height high;
        /// for 300 by 200 the result is 300 | (200 &lt;&lt; 16) = 13107500, and values above 65535
        /// wrap.
        /// </summary>
        private static nint SizeToIntPtr(Size size)
        {
            int value = ((int)size.Width) & 0xFFFF;
            value |= (((int)size.Height) & 0xFFFF) << 16;

            return new IntPtr(value);
        }

        /// <summary>
        /// Reverses the packing: the low 16 bits are the width and the next 16 the height, and
        /// 0xFFFF in either half means unbounded; for 0xFFFF00C8 the constraint is 200 wide with
        /// infinite height.
        /// </summary>
        private static Size IntPtrToSizeConstraint(IntPtr ptr)
        {
            long value = ptr.ToInt64();

            int width = (int)(value & 0xFFFF);

            int height = (int)((value & 0xFFFF0000) >> 16);

            // must have MaximumSize
            var sizeConstraint = new Size(
                                          width != 0xFFFF ? width : double.PositiveInfinity,
                                          height != 0xFFFF ? height : double.PositiveInfinity);

            return sizeConstraint;
        }

        private void FocusChildControl()
        {
            // The HwndSource window is brought to the foreground and given Win32 focus before WPF
            // focus is moved inside it.
            NativeMethods.SetForegroundWindow(_hwndSource.Handle);
            NativeMethods.SetFocus(_hwndSource.Handle);

            if (_wpfContent != null)
            {
                _wpfContent.MoveFocus(new TraversalRequest(FocusNavigationDirection.First));
            }
            else if (_winFormsContent != null)
            {
                _winFormsContent.Focus();
            }
        }

        public void Dispose()
        {
            // Disposal must run on the thread owning the application dispatcher; from any other
            // thread the call is queued there and returns before anything is released.
            Dispatcher dispatcher = Application.Current.Dispatcher;

            if (!dispatcher.CheckAccess())
            {
                dispatcher.BeginInvoke(new Action(Dispose));

                return;
            }

            if (_hwndSource != null)
            {
                // The host owns the HwndSource passed to its constructor and releases it here.
                _hwndSource.Dispose();
            }

            if (_winFormsContent != null)
            {
                _winFormsContent.Dispose();
            }

            if (_host != null)
            {
                _host.Dispose();
                _host.Child = null;
                _host = null;
            }
        }

        #region Private constants

        /// <summary>
        /// Message ids shared with the embedding window; both sides have to use the same values.
        /// </summary>
        private const int WM_GETDESIREDSIZE = 0x0401;

        private const int WM_REMOTEPARENTWINDOWHANDLE = 0x0402;

        private const int WM_FOCUSCHILDCONTROL = 0x0403;

        #endregion
    }
}
