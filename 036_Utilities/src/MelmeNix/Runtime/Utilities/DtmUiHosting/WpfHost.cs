using System;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Threading;
using MelmeNix.Runtime.Utilities.Native;
using Fdt.FrameComponent.Utilities;
using Application = System.Windows.Application;
using Control = System.Windows.Forms.Control;
using ContainerControl = System.Windows.Forms.ContainerControl;
using UserControl = System.Windows.Controls.UserControl;
using WindowsFormsHost =  System.Windows.Forms.Integration.WindowsFormsHost;

namespace MelmeNix.Runtime.Utilities.DtmUiHosting
{
    /// <summary>
    /// Windows host to present foreign controls in WPF presentation.
    /// </summary>
    public partial class WpfHost : UserControl, IDisposable
    {
        /// <summary>
        /// Private messages at WM_USER (0x400) and above, exchanged with the surrounding native
        /// window.
        /// </summary>
        private const int WmHostMeasure = 0x401;
        private const int WmHostPreviousWindow = 0x402;
        private const int WmHostSetFocus = 0x403;

        private readonly HwndSource _hwndSource;
        private IntPtr _previousWindowHandle = IntPtr.Zero;
        private Control _formsControl;
        private UIElement _wpfContent;
        private WindowsFormsHost _wrapper;
        private bool _isFormsControlMeasured;

        /// <summary>
        /// Initializes a new instance of the <see cref="WpfHost"/> class.
        /// </summary>
        /// <param name="hwndSource">The WPF/hWnd window.</param>
        public WpfHost(HwndSource hwndSource)
        {
            InitializeComponent();
            Background = SystemColors.ControlBrush;
            _hwndSource = hwndSource;
        }

        /// <summary>
        /// Returns the native Windows handle (HWND) of the windows presentation.
        /// </summary>
        public IntPtr HwndSourceHandle
        {
            get
            {
                return _hwndSource.Handle;
            }
        }

        /// <summary>
        /// Determines whether the control was measured once.
        /// </summary>
        private bool IsMeasured()
        {
            // Zero width means layout has not yet run, so the control counts as not measured.
            var actualWidth = (int)ActualWidth;
            if (actualWidth == 0) return false;

            var desiredWidth = (int)DesiredSize.Width;
            // Measured once the arranged width equals the desired width, truncated to whole units
            // on both sides.
            return actualWidth == desiredWidth;
        }

        #region IDisposable Members

        /// <summary>
        /// Performs application-defined tasks associated with freeing, 
        /// releasing, or resetting unmanaged resources and removes all events handlers
        /// assigned to a object.
        /// </summary>
        public void Dispose()
        {
            // This is necessary because this class could be disposed from a non WPF thread. 
            Dispatcher wpfDispatcher = Application.Current.Dispatcher;
            if (!wpfDispatcher.CheckAccess())
            {
                // Re-queues itself on the WPF thread and returns; cleanup then happens
                // asynchronously, later than the call.
                wpfDispatcher.BeginInvoke(new Action(Dispose));
                return;
            }

            if (_hwndSource != null)
            {
                // The hook goes first so no message reaches this host while its source is being
                // torn down.
                _hwndSource.RemoveHook(HwndSourceHook);
                _hwndSource.Dispose();
            }

            if (_formsControl != null)
                _formsControl.Dispose();

            if (_wrapper != null)
            {
                _wrapper.Dispose();
                // Child is detached after the wrapper is disposed, then the reference dropped so a
                // second Dispose skips this block.
                _wrapper.Child = null;
                _wrapper = null;
            }
        }

        #endregion

        /// <summary>
        /// Wraps the DTM UI object into a WPF window.
        /// </summary>
        /// <param name="uiControl">Control or element to wrap.</param>
        /// <param name="hostName">Optional host name that can be used while debugging.</param>
        /// <returns>Wrapped WPF content to present in WPF windows.</returns>
        public static WpfHost WrapDtmUiControl(object uiControl, string hostName = null)
        {
            if (uiControl == null) throw new ArgumentNullException("uiControl");


            const string prefix = "DTM-WPF-Wrapper";
            var name = prefix;
            if (!String.IsNullOrEmpty(hostName))
                name += ": " + hostName;

            // Style 0 at creation; the real child style is applied right after through
            // SetWindowLong.
            HwndSource hwnd = new HwndSource(new HwndSourceParameters(name) { WindowStyle = 0 });

            // Reading Handle creates the native window, which must exist before its style can be
            // changed.
            var handle = hwnd.Handle;
            // GWL_STYLE: WS_CHILD | WS_CLIPCHILDREN
            User32.SetWindowLong(handle, -16, 0x42000000u);
            // SWP_NOSIZE | SWP_NOMOVE | SWP_NOZORDER | SWP_FRAMECHANGED
            User32.SetWindowPos(handle, IntPtr.Zero, 0, 0, 0, 0, 0x27u);

            // Manual sizing lets the parent window size the source instead of the source following
            // its content.
            hwnd.SizeToContent = SizeToContent.Manual;

            WpfHost host = new WpfHost(hwnd);
            // Content, keyboard site and hook are attached before the host is handed out.
            host.TransformFormsControlToWpf(uiControl);
            return host;
        }

        /// <summary>
        /// When overridden in a derived class, measures the size in layout required for child elements 
        /// and determines a size for the <see cref="T:System.Windows.FrameworkElement"/>-derived class.
        /// </summary>
        /// <param name="constraint">Maximum size for the element.</param>
        /// <returns>Size of the element.</returns>
        protected override Size MeasureOverride(Size constraint)
        {
            // Until the first layout pass succeeds, the WinForms control's own pixel size,
            // converted to DIPs, is reported as the desired size.
            if (!_isFormsControlMeasured && _formsControl != null)
            {
                // First time we need to trigger a re-measure on the WinForms control to allow it determining its initial size.
                if (IsMeasured())
                    _isFormsControlMeasured = true;
                else
                    return GuiConverter.PixelToDip(_formsControl.Size);
            }

            // All other cases we simply let WPF overloading MeasureOverride do it's job
            return base.MeasureOverride(constraint);
        }

        /// <summary>
        /// Packs a size into one pointer value: width in the low 16 bits, height in the high 16
        /// bits. Example: 300x200 gives 0x00C8012C. Larger values are truncated.
        /// </summary>
        private static IntPtr SizeTo_WPARAM(Size s)
        {
            // The width goes into the low word, the height into the high word.
            int x, y;

            x = (int)s.Width;
            y = (int)s.Height;

            return new IntPtr(((ushort)x) | (y << 16));
        }

        static Size WPARAM_To_Size(IntPtr wparam)
        {
            // Inverse of SizeTo_WPARAM; 0xFFFF in a half means unconstrained and maps to infinity.
            long lwparam = wparam.ToInt64();

            int x = (int)(lwparam & 0xffff);
            // The mask keeps only bits 16 to 31, so any higher bits of a 64-bit pointer are
            // ignored.
            int y = (int)((lwparam & 0xffff0000L) >> 16);
            return new Size(
                x == 0xffff ? double.PositiveInfinity : x,
                y == 0xffff ? double.PositiveInfinity : y);
        }

        private void TransformFormsControlToWpf(object uiControl)
        {
            AdjustTransformation(uiControl);
            // The site is attached to the source so tabbing out of the last control raises
            // TabbingFinished.
            InputSite site = new InputSite(_hwndSource);
            ((IKeyboardInputSink)_hwndSource).KeyboardInputSite = site;
            site.TabbingFinished += OnTabbingFinished;

            _hwndSource.AddHook(HwndSourceHook);
      
            // Setting RootVisual last shows the content only after the hook and site are in place.
            _hwndSource.RootVisual = this;
        }

        private void AdjustTransformation(object uiControl)
        {
            
            var uiElement = uiControl as UIElement;

            if (uiElement == null)
            {
                // Anything that is neither a UIElement nor a WinForms Control is silently not
                // shown.
                var winFormsControl = uiControl as Control;
                if (winFormsControl != null)
                {
                    var containerControl = winFormsControl as ContainerControl;
                    if (containerControl != null)
                        containerControl.AutoScaleMode = AutoScaleMode.Dpi;
                    _wrapper = new WindowsFormsHost { Child = winFormsControl };
                    uiElement = _wrapper;
                    _formsControl = winFormsControl;
                }
            }
            if (uiElement != null)
            {
                // Need to reset the width and height to NaN
                // if the contained element was sized with WH or relative sizes.
                // Otherwise the WPF framework will automatically size us to be as
                // big as the inner control.
                FrameworkElement wpfFrameworkElement = uiElement as FrameworkElement;
                if (wpfFrameworkElement != null)
                {
                    wpfFrameworkElement.Width = Double.NaN;
                    wpfFrameworkElement.Height = Double.NaN;
                }
                _wpfContent = uiElement;
                dockPanel.Children.Add(uiElement);
            }
        }

        private IntPtr HwndSourceHook(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam, ref bool handled)
        {
            IntPtr result = IntPtr.Zero;

            switch (msg)
            {
                case WmHostMeasure:
                    {
                        // The available size arrives in lParam, packed in the same layout as
                        // SizeTo_WPARAM.
                        Size newAvailableSize = WPARAM_To_Size(lParam);
                        
                        Measure(newAvailableSize);

                        // The desired size is returned as the message result, packed in the same
                        // layout.
                        result = SizeTo_WPARAM(DesiredSize);

                        handled = true;
                    }
                    break;
                case WmHostSetFocus:
                    SetFocus();
                    handled = true;
                    break;
                case WmHostPreviousWindow:
                    // Records the native window that later receives focus once tabbing leaves this
                    // host.
                    _previousWindowHandle = wParam;
                    handled = true;
                    break;
                default:
                    handled = false;
                    break;
            }

            return result;
        }

       
        
        private void OnTabbingFinished()
        {
            // Hands focus back to the previous window through the same private set-focus message;
            // a zero handle means none was registered yet.
            User32.SendMessage(_previousWindowHandle, WmHostSetFocus, IntPtr.Zero, IntPtr.Zero);

        }

        private void SetFocus()
        { 
            // The window is brought to the foreground before the native focus is set.
            User32.SetForegroundWindow(_hwndSource.Handle);
            User32.SetFocus(_hwndSource.Handle);

            if (_wpfContent != null)
            {
                // WPF content, including a WindowsFormsHost wrapper, takes focus on its first tab
                // stop.
                _wpfContent.MoveFocus(new TraversalRequest(FocusNavigationDirection.First));
            }
            else if (_formsControl != null)
            {
                _formsControl.Focus();
            }
        }
    }
}
