using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Fdt.ClrExtension.Common.HostProcess
{
    /// <summary>
    /// The dialog a modal DTM screen is shown in. Closing by the user is not done here but handed
    /// on as CloseRequested; only ForceClose closes it.
    /// </summary>
    public class ModalHost : Form
    {
        private Control _dtmUi;
        private bool _closeForced;

        public ModalHost()
        {
            StartPosition = FormStartPosition.CenterParent;
            ShowInTaskbar = false;
            MinimizeBox = false;
            MaximizeBox = false;
        }

        public event EventHandler CloseRequested;

        public void SetDtmUi(Control dtmUi)
        {
            _dtmUi = dtmUi;
            if (_dtmUi == null)
            {
                return;
            }

            ClientSize = _dtmUi.Size;
            _dtmUi.Dock = DockStyle.Fill;
            Controls.Add(_dtmUi);
        }

        /// <summary>
        /// Takes the DTM's control off the dialog without disposing it; the DTM owns it.
        /// </summary>
        public void ReleaseDtmUi()
        {
            if (_dtmUi != null)
            {
                Controls.Remove(_dtmUi);
                _dtmUi = null;
            }
        }

        public void ForceClose()
        {
            _closeForced = true;
            Close();
        }

        protected override void OnClosing(CancelEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }

            if (!_closeForced)
            {
                e.Cancel = true;
                if (CloseRequested != null)
                {
                    CloseRequested(this, EventArgs.Empty);
                }
            }
        }
    }
}
