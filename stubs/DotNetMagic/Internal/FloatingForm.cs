// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Docking;

namespace Crownwood.DotNetMagic.Internal
{
    /// <summary>Tool window that holds a floating zone; closing it asks to hide its contents.</summary>
    internal class FloatingForm : Form
    {
        private readonly DockingManager m_Manager;
        private readonly Zone m_Zone;
        private bool m_Closing;

        internal FloatingForm(DockingManager manager, Zone zone)
        {
            m_Manager = manager;
            m_Zone = zone;
            FormBorderStyle = FormBorderStyle.SizableToolWindow;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            zone.Dock = DockStyle.Fill;
            Controls.Add(zone);
        }

        /// <summary>Closes the form for good (the zone is gone).</summary>
        internal void CloseForm()
        {
            m_Closing = true;
            Controls.Remove(m_Zone);
            Close();
            Dispose();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            if (!m_Closing && e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;
                m_Manager.RequestHideZone(m_Zone);
            }
            base.OnFormClosing(e);
        }

        protected override void OnLocationChanged(EventArgs e)
        {
            base.OnLocationChanged(e);
            m_Manager.RecordZoneSize(m_Zone);
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            m_Manager.RecordZoneSize(m_Zone);
        }
    }
}
