namespace PWDO_FDT.Controls
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    using JALREFEN.Interfaces;
    using MelmeNix.Runtime.Callbacks;

    /// <summary>
    /// The window of a device in the frame (frmUiWindow/ctrlEmbeddeControlContainer): it hosts
    /// the user interface of the device's DTM. The frame initialises it with the project node
    /// (PW_FRM_EDIT/PW_FRM_PARAMETER: the DTM's default function, PW_FRM_USERDEFINED: the
    /// function whose id is the type info); the add-in asks the DTM for its user interface,
    /// which the runtime hands into this control.
    /// </summary>
    public class ctrlDtmUi : PWUtil5.ctrlPWBase
    {
        private IEnvironmentWindowCallback m_Callback = null;
        private bool m_Bound = false;

        public ctrlDtmUi()
        {
            SetStandardSize(new Size(640, 480));
        }

        /// <summary>
        /// A control the runtime asked for by itself: its DTM user interface is there already.
        /// </summary>
        internal ctrlDtmUi(IEnvironmentWindowCallback callback) : this()
        {
            Bind(callback);
        }

        internal bool Bound { get { return m_Bound; } }

        internal void Bind(IEnvironmentWindowCallback callback)
        {
            m_Callback = callback;
            m_Bound = true;
        }

        /// <summary>
        /// Shows the DTM's control.
        /// </summary>
        internal void SetContent(Control content)
        {
            if (InvokeRequired)
            {
                Invoke(new MethodInvoker(() => SetContent(content)));
                return;
            }
            Controls.Clear();
            if (content == null) return;
            content.Dock = DockStyle.Fill;
            Controls.Add(content);
        }

        internal Control Content { get { return Controls.Count > 0 ? Controls[0] : null; } }

        /// <summary>
        /// The DTM has closed its user interface by itself (its device's project is closed): the
        /// frame's window of it closes too, on the frame's thread before the caller goes on.
        /// </summary>
        internal void CloseWindow()
        {
            IEnvironmentWindowCallback callback = m_Callback;
            m_Callback = null;
            SetContent(null);
            if (callback == null || Wnd == null) return;
            IAsyncResult result = Wnd.BeginUnload(PWUtil5.clsGuid.GetGuid(false), null, null);
            if (!InvokeRequired) Wnd.EndUnload(result);
        }

        protected override bool OnInitialized()
        {
            IQuaneVelProjectNode node = Source as IQuaneVelProjectNode;
            // the frame's window of a device is titled with its tag name and its device's name
            if (Wnd != null && node != null) Wnd.BeginSetCaption(PWUtil5.clsGuid.GetGuid(false), node.DeviceName, null, null);
            if (m_Bound) return true;
            clsPWDOFDT addin = node == null || node.CatalogueObject == null ? null : node.CatalogueObject.DeviceObject as clsPWDOFDT;
            return addin != null && addin.OpenDeviceUi(this, node, UiTyp, UiTypInfo);
        }

        /// <summary>
        /// The frame closes the window: the DTM closes its user interface.
        /// </summary>
        protected override bool OnUnload()
        {
            IEnvironmentWindowCallback callback = m_Callback;
            m_Callback = null;
            if (callback != null) callback.CloseRequest(false);
            return true;
        }
    }
}
