// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Drawing;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Internal;

namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>
    /// Docking window that shows a content: a caption with its title, an auto-hide pin and a
    /// close button, and the content's control below. Double-clicking the caption floats or
    /// docks it; right-clicking opens the context menu.
    /// </summary>
    public class WindowContent : Window
    {
        private readonly DockingManager m_Manager;
        private readonly Content m_Content;
        private readonly Panel m_Caption;
        private readonly Label m_Title;
        private readonly CloseButton m_Close;
        private readonly CloseButton m_Pin;
        private readonly Panel m_Body;

        internal WindowContent(DockingManager manager, Content content)
        {
            m_Manager = manager;
            m_Content = content;

            m_Body = new Panel();
            m_Body.Dock = DockStyle.Fill;

            m_Caption = new Panel();
            m_Caption.Dock = DockStyle.Top;
            m_Caption.Height = 20;
            m_Caption.BackColor = SystemColors.InactiveCaption;

            m_Title = new Label();
            m_Title.Dock = DockStyle.Fill;
            m_Title.TextAlign = ContentAlignment.MiddleLeft;
            m_Title.AutoEllipsis = true;
            m_Title.UseMnemonic = false;
            m_Title.ForeColor = SystemColors.InactiveCaptionText;
            m_Title.DoubleClick += delegate { m_Manager.ToggleFloating(m_Content); };
            m_Title.MouseUp += Title_MouseUp;

            m_Pin = new CloseButton();
            m_Pin.IsPin = true;
            m_Pin.Dock = DockStyle.Right;
            m_Pin.Width = 18;
            m_Pin.Click += delegate { m_Manager.ToggleContentAutoHide(m_Content); };

            m_Close = new CloseButton();
            m_Close.Dock = DockStyle.Right;
            m_Close.Width = 18;
            m_Close.Click += delegate { m_Manager.RequestHide(m_Content); };

            m_Caption.Controls.Add(m_Title);
            m_Caption.Controls.Add(m_Pin);
            m_Caption.Controls.Add(m_Close);
            Controls.Add(m_Body);
            Controls.Add(m_Caption);
            BorderStyle = BorderStyle.FixedSingle;
        }

        /// <summary>The content the window shows.</summary>
        public Content CurrentContent
        {
            get { return m_Content; }
        }

        /// <summary>Puts the content's control into the window; a top-level form becomes a borderless child.</summary>
        internal void HostControl()
        {
            Control control = m_Content.Control;
            if (control != null && ReferenceEquals(control.Parent, m_Body))
                return;
            m_Body.Controls.Clear();
            if (control == null)
                return;
            Form form = control as Form;
            if (form != null && form.TopLevel)
            {
                form.TopLevel = false;
                form.FormBorderStyle = FormBorderStyle.None;
            }
            control.Dock = DockStyle.Fill;
            m_Body.Controls.Add(control);
            if (form != null)
                form.Visible = true;
        }

        /// <summary>Takes the content's control out of the window without disposing it.</summary>
        internal void ReleaseControl()
        {
            m_Body.Controls.Clear();
        }

        internal void UpdateCaption()
        {
            m_Title.Text = m_Content.Title;
            m_Pin.Visible = m_Content.State != State.Floating;
            m_Pin.Pinned = !m_Content.AutoHidden;
            m_Pin.Invalidate();
        }

        protected override void OnEnter(EventArgs e)
        {
            base.OnEnter(e);
            m_Caption.BackColor = SystemColors.ActiveCaption;
            m_Title.ForeColor = SystemColors.ActiveCaptionText;
        }

        protected override void OnLeave(EventArgs e)
        {
            base.OnLeave(e);
            m_Caption.BackColor = SystemColors.InactiveCaption;
            m_Title.ForeColor = SystemColors.InactiveCaptionText;
        }

        private void Title_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
                m_Manager.ShowContentMenu(this, m_Title.PointToScreen(e.Location));
        }
    }
}
