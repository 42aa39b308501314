// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>
    /// A page of a <see cref="TabControl"/>: a panel that holds its own child controls or one
    /// <see cref="Control"/> filling it, with the title and icon shown on its tab.
    /// </summary>
    [ToolboxItem(false)]
    public class TabPage : Panel
    {
        private string m_Title = "";
        private string m_ToolTip = "";
        private Icon m_Icon;
        private Control m_Control;
        private bool m_Selected;
        private Color m_SelectBackColor = Color.Empty;
        private Color m_SelectTextBackColor = Color.Empty;
        private Color m_SelectTextColor = Color.Empty;
        private Color m_InactiveBackColor = Color.Empty;
        private Color m_InactiveTextBackColor = Color.Empty;
        private Color m_InactiveTextColor = Color.Empty;

        /// <summary>Tab control the page belongs to, set by <see cref="TabPageCollection"/>.</summary>
        internal TabControl Owner;

        public TabPage()
        {
        }

        /// <summary>Text shown on the tab.</summary>
        public string Title
        {
            get { return m_Title; }
            set
            {
                m_Title = value ?? "";
                RefreshHeader();
            }
        }

        /// <summary>Tip shown for the tab when its tab control shows text tips.</summary>
        public string ToolTip
        {
            get { return m_ToolTip; }
            set
            {
                m_ToolTip = value ?? "";
                RefreshHeader();
            }
        }

        /// <summary>Icon drawn in front of the title.</summary>
        public Icon Icon
        {
            get { return m_Icon; }
            set
            {
                m_Icon = value;
                RefreshHeader();
            }
        }

        /// <summary>
        /// Control that fills the page. Setting another one takes the previous one off the page
        /// (without disposing it); a top-level form is turned into a child first.
        /// </summary>
        public Control Control
        {
            get { return m_Control; }
            set
            {
                if (ReferenceEquals(m_Control, value))
                    return;
                if (m_Control != null && Controls.Contains(m_Control))
                    Controls.Remove(m_Control);
                m_Control = value;
                if (value != null)
                {
                    Form form = value as Form;
                    if (form != null && form.TopLevel)
                        form.TopLevel = false;
                    value.Dock = DockStyle.Fill;
                    Controls.Add(value);
                    if (form != null)
                        form.Visible = true;
                }
            }
        }

        /// <summary>True while this page is the selected page of its tab control; setting True selects it.</summary>
        public bool Selected
        {
            get { return Owner != null ? ReferenceEquals(Owner.SelectedTab, this) : m_Selected; }
            set
            {
                m_Selected = value;
                if (value && Owner != null)
                    Owner.SelectedTab = this;
            }
        }

        /// <summary>Back colour of the page body while selected (Empty: the default colour).</summary>
        public Color SelectBackColor
        {
            get { return m_SelectBackColor; }
            set
            {
                m_SelectBackColor = value;
                if (value.IsEmpty)
                    ResetBackColor();
                else
                    BackColor = value;
            }
        }

        /// <summary>Back colour of the tab while selected.</summary>
        public Color SelectTextBackColor
        {
            get { return m_SelectTextBackColor; }
            set { m_SelectTextBackColor = value; RefreshHeader(); }
        }

        /// <summary>Text colour of the tab while selected.</summary>
        public Color SelectTextColor
        {
            get { return m_SelectTextColor; }
            set { m_SelectTextColor = value; RefreshHeader(); }
        }

        /// <summary>Back colour of the page body while not selected.</summary>
        public Color InactiveBackColor
        {
            get { return m_InactiveBackColor; }
            set { m_InactiveBackColor = value; }
        }

        /// <summary>Back colour of the tab while not selected.</summary>
        public Color InactiveTextBackColor
        {
            get { return m_InactiveTextBackColor; }
            set { m_InactiveTextBackColor = value; RefreshHeader(); }
        }

        /// <summary>Text colour of the tab while not selected.</summary>
        public Color InactiveTextColor
        {
            get { return m_InactiveTextColor; }
            set { m_InactiveTextColor = value; RefreshHeader(); }
        }

        /// <summary>Selection wish kept while the page belongs to no tab control.</summary>
        internal bool SelectedWish
        {
            get { return m_Selected; }
        }

        internal bool HasHeaderColors
        {
            get
            {
                return !m_SelectTextBackColor.IsEmpty || !m_SelectTextColor.IsEmpty
                    || !m_InactiveTextBackColor.IsEmpty || !m_InactiveTextColor.IsEmpty;
            }
        }

        private void RefreshHeader()
        {
            if (Owner != null)
                Owner.RefreshHeader(this);
        }
    }
}
