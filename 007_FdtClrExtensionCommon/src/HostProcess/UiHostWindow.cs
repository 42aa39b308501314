/*
 * Base class for hosted windows. It implements IUiHostWindow by sending WinForms and WPF controls
 * to a single abstract HostControlImpl, the handle query to GetWin32Handle, and ForceClose to a
 * call posted on App.SynchronizationContext. GetWinFormsControl adapts WPF elements by wrapping
 * them in an ElementHost sized to their measured size. Subclasses report that they have closed
 * through OnClosed, which passes Id to the owner's callback.
 */
using Fdt.Dtm.Ui;
using System;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Forms.Integration;

namespace Fdt.ClrExtension.Common.HostProcess
{
    abstract class UiHostWindow : IUiHostWindow
    {
        protected UiHostWindow(HostForm parent, HostWindowConfiguration hostWindowConfiguration, int id, Action<int> closed)
        {
            if (parent == null)
            {
                throw new ArgumentNullException("parent");
            }
            if (closed == null)
            {
                throw new ArgumentNullException("closed");
            }

            // The configuration is not null-checked, but GetTitle and UiHost's tag lookups read
            // it.
            WindowConfiguration = hostWindowConfiguration;
            Parent = parent;
            _closed = closed;
            Id = id;
        }

        public event UiControlLoadedEventHandler UiControlLoaded;
        public event UiCloseRequestEventHandler UiCloseRequest;

        public int Id { get; private set; }
        public HostWindowConfiguration WindowConfiguration { get; private set; }
        public HostForm Parent { get; private set; }

        IntPtr IUiHostWindow.Win32Handle
        {
            get { return GetWin32Handle(); }
        }

        public void RequestFocus()
        {
        }

        void IUiHostWindow.HostWinFormsControl(Control userControl)
        {
            HostControlImpl(userControl);
        }

        void IUiHostWindow.HostWpfControl(UIElement userControl)
        {
            HostControlImpl(userControl);
        }

        void IUiHostWindow.ForceClose()
        {
            // Posted, so the subclass's ForceClose runs on the UI context whatever thread calls;
            // the caller returns before the window has closed.
            App.SynchronizationContext.Post(ForceClose);
        }

        /// <summary>
        /// Internal, so UiHost can pass a form-level close on to each window.
        /// </summary>
        internal void InvokeUiCloseRequest()
        {
            if (UiCloseRequest != null)
            {
                UiCloseRequest();
            }
        }

        /// <summary>
        /// Returns the object itself for a WinForms control, a new ElementHost for a WPF element,
        /// and null for anything else, including null.
        /// </summary>
        protected static Control GetWinFormsControl(object control)
        {
            var winFormsControl = control as Control;

            if (winFormsControl != null)
            {
                return winFormsControl;
            }
            
            var wpfControl = control as UIElement;

            if (wpfControl != null)
            {
                // Measuring against infinite space gives the element's natural size, which becomes
                // the host's client size; for example, a DesiredSize of 300.7x200.2 is truncated
                // to 300x200.
                wpfControl.Measure(new Size(System.Double.PositiveInfinity, System.Double.PositiveInfinity));
                var size = wpfControl.DesiredSize;

                var elementHost = new ElementHost();

                try
                {
                    elementHost.Child = wpfControl;
                    elementHost.ClientSize = new System.Drawing.Size((int) size.Width, (int) size.Height);

                    // The local is cleared, so the finally block disposes the ElementHost only
                    // when setting Child or ClientSize threw.
                    var result = elementHost;
                    elementHost = null;

                    return result;
                }
                finally
                {
                    if (elementHost != null)
                    {
                        elementHost.Dispose();
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Subclasses call this after removing their tab or owned-window count, because the
        /// callback checks those counts to decide whether to close the parent form.
        /// </summary>
        protected void OnClosed()
        {
            _closed(Id);
            _closed = null;
        }

        protected string GetTitle()
        {
            string uiLabel = WindowConfiguration.UiFunction.Label;

            return uiLabel;
        }

        protected void InvokeUiControlLoaded()
        {
            if (UiControlLoaded != null)
            {
                UiControlLoaded();
            }
        }

        protected abstract IntPtr GetWin32Handle();
        protected abstract void HostControlImpl(Object control);
        protected abstract void ForceClose();

        private Action<int> _closed;
    }
}
