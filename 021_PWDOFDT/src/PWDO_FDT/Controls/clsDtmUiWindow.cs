namespace PWDO_FDT.Controls
{
    using System.Windows.Forms;
    using System.Windows.Forms.Integration;

    using MelmeNix.Runtime.Callbacks;

    /// <summary>
    /// The window the add-in gives the runtime for a DTM user interface (IEnvironmentGui
    /// OpenWindow): the DTM's control goes into the frame's control of the device (an FDT 1.2
    /// DTM's ActiveX control in the runtime's host of it), an FDT 3 web user interface into a host
    /// of it there.
    /// </summary>
    internal class clsDtmUiWindow : IEnvironmentWindow, IEnvironmentDtmUiHostFdt3, IEnvironmentDtmUiHostFdt1UserControl
    {
        protected readonly ctrlDtmUi m_Control;
        protected readonly string m_Caption;
        protected Form m_Dialog = null;

        internal clsDtmUiWindow(ctrlDtmUi control, string caption)
        {
            m_Control = control;
            m_Caption = caption;
        }

        public void AddWinFormsControl(Control userControl)
        {
            m_Control.SetContent(userControl);
        }

        public void AddControl(UserControl userControl)
        {
            m_Control.SetContent(userControl);
        }

        /// <summary>
        /// A WPF user interface is hosted in an ElementHost (Windows only).
        /// </summary>
        public void AddWPFControl(System.Windows.UIElement uiElement)
        {
            m_Control.SetContent(new ElementHost { Child = uiElement });
        }

        public Fdt.Fits.IDtmWebUiHost AddWebUi(string webUiPackagePath, string startPage, string dtmId, System.Guid deviceTypeId)
        {
            clsDtmWebUiHost host = new clsDtmWebUiHost();
            m_Control.SetContent(host.View);
            return host;
        }

        public void CloseWindow()
        {
            if (m_Dialog != null) m_Dialog.Close();
            m_Control.CloseWindow();
        }

        public bool OnDtmCloseRequest()
        {
            CloseWindow();
            return true;
        }

        public void RequestFocus()
        {
            m_Control.Focus();
        }
    }

    /// <summary>
    /// The dialog of a DTM user interface (IEnvironmentGui OpenDialog), shown modal in a window of
    /// its own; the runtime tells a dialog from a window by this interface.
    /// </summary>
    internal class clsDtmUiDialog : clsDtmUiWindow, IEnvironmentDialog
    {
        internal clsDtmUiDialog(ctrlDtmUi control, string caption)
            : base(control, caption)
        {
        }

        public void ShowModal()
        {
            using (m_Dialog = new Form { Text = m_Caption, ClientSize = m_Control.StandardSize, StartPosition = FormStartPosition.CenterParent })
            {
                m_Control.Dock = DockStyle.Fill;
                m_Dialog.Controls.Add(m_Control);
                m_Dialog.ShowDialog();
                m_Dialog.Controls.Remove(m_Control);
            }
            m_Dialog = null;
        }
    }
}
