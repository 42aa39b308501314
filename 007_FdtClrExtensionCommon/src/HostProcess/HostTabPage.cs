using System;
using System.Windows.Forms;
using Fdt.ClrExtension.Common.HostProcess.ButtonlessUi;
using Fdt.Dtm;
using Fdt.Dtm.Ui;

namespace Fdt.ClrExtension.Common.HostProcess
{
    /// <summary>
    /// One tab of the HostForm: the DTM's control, its action buttons below it and a status line
    /// with the online state above it.
    /// </summary>
    public class HostTabPage : TabPage
    {
        private readonly ActionArea _actionArea;
        private readonly Label _statusArea;
        private Control _dtmUi;
        private IUiStatusFacade _uiStatus;

        public HostTabPage()
        {
            _actionArea = new ActionArea { Dock = DockStyle.Bottom, Height = 40 };
            _statusArea = new Label { Dock = DockStyle.Top, Height = 20, Visible = false };
            Controls.Add(_actionArea);
            Controls.Add(_statusArea);
        }

        /// <summary>
        /// The page takes the control's size plus its action and status areas.
        /// </summary>
        public void SetDtmUi(Control dtmUi)
        {
            _dtmUi = dtmUi;
            if (_dtmUi == null)
            {
                return;
            }

            Size = new System.Drawing.Size(_dtmUi.Width, _dtmUi.Height + _actionArea.Height + _statusArea.Height);
            _dtmUi.Dock = DockStyle.Fill;
            Controls.Add(_dtmUi);
            _dtmUi.BringToFront();
        }

        public void InitializeActionArea(IStandardActions standardActions, IApplicationSpecificActions customActions)
        {
            _actionArea.Initialize(standardActions, customActions);
        }

        public void InitializeStatusArea(IUiStatusFacade uiStatus)
        {
            _uiStatus = uiStatus;
            if (_uiStatus == null)
            {
                return;
            }

            _uiStatus.OnlineStateChanged += HandleOnlineStateChanged;
            _statusArea.Text = _uiStatus.OnlineState.ToString();
            _statusArea.Visible = true;
        }

        /// <summary>
        /// Takes the DTM's control off the page without disposing it; the DTM owns it.
        /// </summary>
        public void ReleaseDtmUi()
        {
            if (_uiStatus != null)
            {
                _uiStatus.OnlineStateChanged -= HandleOnlineStateChanged;
                _uiStatus = null;
            }

            _actionArea.Initialize(null, null);
            if (_dtmUi != null)
            {
                Controls.Remove(_dtmUi);
                _dtmUi = null;
            }
        }

        private void HandleOnlineStateChanged(Guid dtmSystemTag, OnlineState onlineState, Fdt.Communication.CommunicationError communicationError)
        {
            if (InvokeRequired)
            {
                BeginInvoke(new Action(() => _statusArea.Text = onlineState.ToString()));
                return;
            }
            _statusArea.Text = onlineState.ToString();
        }
    }
}
