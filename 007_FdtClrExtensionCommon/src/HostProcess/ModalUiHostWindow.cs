/*
 * Hosts a UI control in its own modal dialog owned by a HostForm. HostControlImpl posts the work
 * to App.SynchronizationContext, where it builds a ModalHost, wires its events, counts it as an
 * owned window of the parent and shows it with ShowDialog. The Win32 handle is obtained by waiting
 * on a reset event that the dialog's HandleCreated sets. ForceClose undoes the wiring and the
 * ownership count before it reports closure.
 */
using Fdt.Dtm.Ui;
using System;
using System.Threading;
using System.Windows.Forms;

namespace Fdt.ClrExtension.Common.HostProcess
{
    class ModalUiHostWindow : UiHostWindow, IDisposable
    {
        public ModalUiHostWindow(HostForm parent, HostWindowConfiguration hostWindowConfiguration, int id, Action<int> closed)
            : base(parent, hostWindowConfiguration, id, closed)
        {
            // Starts unsignalled and is never reset, so after the first handle creation
            // GetWin32Handle returns without waiting.
            _handleCreatedEvent = new ManualResetEvent(false);
        }

        public void Dispose()
        {
            if (_handleCreatedEvent != null)
            {
                _handleCreatedEvent.Close();
            }
        }

        protected override void ForceClose()
        {
            if (_modalHost != null)
            {
                // The handlers are removed first, so closing the dialog cannot raise a close
                // request back through this window.
                ConnectEventHandlers(false);
                Parent.RemoveOwnedWindow();

                _modalHost.ReleaseDtmUi();
                _modalHost.ForceClose();
                _modalHost = null;
            }

            OnClosed();
        }

        protected override IntPtr GetWin32Handle()
        {
            // Blocks the caller for up to one second while the posted hosting work creates the
            // dialog handle; on timeout it returns IntPtr.Zero.
            var created = _handleCreatedEvent.WaitOne(1000, false);

            if (!created)
            {
                return System.IntPtr.Zero;
            }

            return _modalHost.Handle;
        }

        protected override void HostControlImpl(Object control)
        {
            // Post is used instead of Send because ShowDialog does not return until the dialog
            // closes, and Send would hold the caller for that whole time.
            App.SynchronizationContext.Post(
                () =>
                {
                    _modalHost = new ModalHost();
                    ConnectEventHandlers(true);

                    _modalHost.Text = GetTitle();

                    Control winFormsControl = GetWinFormsControl(control);
                    _modalHost.SetDtmUi(winFormsControl);

                    // Raised before ShowDialog, because any code after ShowDialog runs only once
                    // the dialog has closed.
                    InvokeUiControlLoaded();

                    // Paired with RemoveOwnedWindow in ForceClose; while the count is above zero,
                    // UiHost keeps the parent form open.
                    Parent.AddOwnedWindow();
                    _modalHost.ShowDialog(Parent);
                });
        }

        private void ConnectEventHandlers(bool connect)
        {
            if (_modalHost == null)
            {
                return;
            }

            if (connect)
            {
                _modalHost.CloseRequested += HandleCloseRequested;
                _modalHost.HandleCreated += HandleCreated;
            }
            else
            {
                _modalHost.CloseRequested -= HandleCloseRequested;
                _modalHost.HandleCreated -= HandleCreated;
            }
        }

        private void HandleCloseRequested(Object sender, EventArgs e)
        {
            InvokeUiCloseRequest();
        }

        private void HandleCreated(Object sender, EventArgs e)
        {
            _handleCreatedEvent.Set();
        }

        private readonly ManualResetEvent _handleCreatedEvent;
        private ModalHost _modalHost;
    }
}
