// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Common;
using Crownwood.DotNetMagic.Internal;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>
    /// Tab control whose pages are <see cref="TabPage"/> panels. Built on a Windows Forms tab
    /// control: each page sits in a Windows Forms tab page of its own.
    /// </summary>
    public class TabControl : Panel
    {
        private readonly System.Windows.Forms.TabControl m_Tabs;
        private readonly List<System.Windows.Forms.TabPage> m_Hosts = new List<System.Windows.Forms.TabPage>();
        private readonly TabPageCollection m_Pages;
        private readonly ImageList m_Images;
        private readonly CloseButton m_Close;
        private int m_PendingIndex = -1;
        private bool m_ShrinkPagesToFit = true;
        private int m_MaximumHeaderWidth = -1;
        private bool m_TextTips;
        private bool m_ShowClose;
        private Rectangle m_LastTabsArea;

        /// <summary>Raised when the area of the tab headers changes size.</summary>
        public event EventHandler TabsAreaRectChanged;

        /// <summary>Raised when the tab headers get the focus.</summary>
        public event EventHandler PageGotFocus;

        /// <summary>Raised when another page becomes the selected one.</summary>
        internal event EventHandler SelectionChanged;

        /// <summary>Raised after pages were removed.</summary>
        internal event EventHandler PagesChanged;

        /// <summary>Raised when the user asks to close a page (close button, middle click).</summary>
        internal event Action<TabPage> CloseRequested;

        /// <summary>Raised when the user right-clicks a tab; gives the page and the screen point.</summary>
        internal event Action<TabPage, Point> HeaderMenuRequested;

        public TabControl()
        {
            m_Pages = new TabPageCollection(this);
            m_Images = new ImageList();
            m_Images.ColorDepth = ColorDepth.Depth32Bit;
            m_Images.ImageSize = new Size(16, 16);

            m_Tabs = new System.Windows.Forms.TabControl();
            m_Tabs.Dock = DockStyle.Fill;
            m_Tabs.ImageList = m_Images;
            m_Tabs.SelectedIndexChanged += Tabs_SelectedIndexChanged;
            m_Tabs.Click += delegate(object sender, EventArgs e) { OnClick(e); };
            m_Tabs.MouseUp += Tabs_MouseUp;
            m_Tabs.GotFocus += delegate(object sender, EventArgs e) { if (PageGotFocus != null) PageGotFocus(this, e); };
            m_Tabs.DrawItem += Tabs_DrawItem;
            m_Tabs.Resize += delegate(object sender, EventArgs e) { CheckTabsArea(); };

            m_Close = new CloseButton();
            m_Close.Visible = false;
            m_Close.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            m_Close.Click += delegate(object sender, EventArgs e) { RequestClose(SelectedTab); };

            Controls.Add(m_Tabs);
            Controls.Add(m_Close);
            m_Close.BringToFront();
        }

        public TabPageCollection TabPages
        {
            get { return m_Pages; }
        }

        /// <summary>Index of the selected page, -1 when there is none. An index set before the pages exist is applied when they are added.</summary>
        public int SelectedIndex
        {
            get { return m_Pages.Count == 0 ? -1 : m_Tabs.SelectedIndex; }
            set
            {
                if (value >= 0 && value < m_Pages.Count)
                {
                    m_PendingIndex = -1;
                    m_Tabs.SelectedIndex = value;
                }
                else
                {
                    m_PendingIndex = value;
                }
            }
        }

        public TabPage SelectedTab
        {
            get
            {
                int index = SelectedIndex;
                return index >= 0 && index < m_Pages.Count ? m_Pages[index] : null;
            }
            set
            {
                int index = value == null ? -1 : m_Pages.IndexOf(value);
                if (index >= 0)
                    SelectedIndex = index;
            }
        }

        /// <summary>Show the title (or the page's tool tip) as a tip over each tab.</summary>
        public bool TextTips
        {
            get { return m_TextTips; }
            set
            {
                m_TextTips = value;
                m_Tabs.ShowToolTips = value;
                foreach (TabPage page in m_Pages)
                    RefreshHeader(page);
            }
        }

        /// <summary>True: tabs take the width of their text. False: tabs have MaximumHeaderWidth.</summary>
        public bool ShrinkPagesToFit
        {
            get { return m_ShrinkPagesToFit; }
            set { m_ShrinkPagesToFit = value; ApplyHeaderSizing(); }
        }

        /// <summary>Width of a tab while ShrinkPagesToFit is False; -1 for no fixed width.</summary>
        public int MaximumHeaderWidth
        {
            get { return m_MaximumHeaderWidth; }
            set { m_MaximumHeaderWidth = value; ApplyHeaderSizing(); }
        }

        /// <summary>Area taken by the tab headers, in client coordinates.</summary>
        public Rectangle TabsAreaRect
        {
            get
            {
                int height;
                if (m_Tabs.TabCount > 0 && m_Tabs.IsHandleCreated)
                    height = Math.Max(m_Tabs.DisplayRectangle.Top, m_Tabs.GetTabRect(0).Bottom);
                else
                    height = m_Tabs.ItemSize.Height + 4;
                int width = ClientSize.Width - (m_Close.Visible ? m_Close.Width + 4 : 0);
                return new Rectangle(0, 0, Math.Max(0, width), height);
            }
        }

        /// <summary>
        /// Style, OfficeStyle and the four flags below are only stored, and nothing in this stub
        /// reads them, while the library's control is drawn and behaves by such settings.
        /// </summary>
        public VisualStyle Style { get; set; }

        public OfficeStyle OfficeStyle { get; set; }

        public bool AllowDragReorder { get; set; }

        public bool MediaPlayerDockSides { get; set; }

        public bool OfficeDockSides { get; set; }

        public bool ShowDropSelect { get; set; }

        /// <summary>Shows a close button at the right of the tab headers while there are pages.</summary>
        internal bool ShowClose
        {
            get { return m_ShowClose; }
            set { m_ShowClose = value; UpdateCloseButton(); }
        }

        internal void RequestClose(TabPage page)
        {
            if (page != null && CloseRequested != null)
                CloseRequested(page);
        }

        internal void OnPageInserted(int index, TabPage page)
        {
            System.Windows.Forms.TabPage host = new System.Windows.Forms.TabPage();
            host.Padding = new Padding(0);
            page.Owner = this;
            page.Dock = DockStyle.Fill;
            host.Controls.Add(page);
            m_Hosts.Insert(index, host);
            m_Tabs.TabPages.Insert(index, host);
            RefreshHeader(page);
            UpdateCloseButton();
            if (m_PendingIndex >= 0 && m_PendingIndex < m_Pages.Count)
                SelectedIndex = m_PendingIndex;
            else if (page.SelectedWish || m_Pages.Count == 1)
                SelectedIndex = index;
            CheckTabsArea();
        }

        internal void OnPageRemoved(int index, TabPage page)
        {
            System.Windows.Forms.TabPage host = m_Hosts[index];
            m_Hosts.RemoveAt(index);
            m_Tabs.TabPages.Remove(host);
            host.Controls.Remove(page);
            host.Dispose();
            page.Owner = null;
            if (m_Images.Images.ContainsKey(ImageKey(page)))
                m_Images.Images.RemoveByKey(ImageKey(page));
            UpdateCloseButton();
            CheckTabsArea();
        }

        internal void OnPagesChanged()
        {
            if (PagesChanged != null)
                PagesChanged(this, EventArgs.Empty);
        }

        /// <summary>Shows title, tip, icon and colours of the page on its tab.</summary>
        internal void RefreshHeader(TabPage page)
        {
            int index = m_Pages.IndexOf(page);
            if (index < 0)
                return;
            System.Windows.Forms.TabPage host = m_Hosts[index];
            host.Text = page.Title;
            host.ToolTipText = m_TextTips ? (page.ToolTip.Length > 0 ? page.ToolTip : page.Title) : "";
            string key = ImageKey(page);
            if (m_Images.Images.ContainsKey(key))
                m_Images.Images.RemoveByKey(key);
            if (page.Icon != null)
            {
                m_Images.Images.Add(key, page.Icon);
                host.ImageKey = key;
            }
            else
            {
                host.ImageKey = null;
            }
            bool ownerDraw = false;
            foreach (TabPage p in m_Pages)
                ownerDraw |= p.HasHeaderColors;
            m_Tabs.DrawMode = ownerDraw ? TabDrawMode.OwnerDrawFixed : TabDrawMode.Normal;
            m_Tabs.Invalidate();
        }

        private static string ImageKey(TabPage page)
        {
            return "page" + System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(page);
        }

        private void ApplyHeaderSizing()
        {
            if (!m_ShrinkPagesToFit && m_MaximumHeaderWidth > 0)
            {
                m_Tabs.SizeMode = TabSizeMode.Fixed;
                m_Tabs.ItemSize = new Size(m_MaximumHeaderWidth, Math.Max(m_Tabs.ItemSize.Height, 18));
            }
            else
            {
                m_Tabs.SizeMode = TabSizeMode.Normal;
            }
            CheckTabsArea();
        }

        private void UpdateCloseButton()
        {
            bool show = m_ShowClose && m_Pages.Count > 0;
            m_Close.SetBounds(ClientSize.Width - m_Close.Width - 2, 2, m_Close.Width, m_Close.Height);
            if (m_Close.Visible != show)
            {
                m_Close.Visible = show;
                CheckTabsArea();
            }
        }

        protected override void OnResize(EventArgs eventargs)
        {
            base.OnResize(eventargs);
            UpdateCloseButton();
            CheckTabsArea();
        }

        private void CheckTabsArea()
        {
            Rectangle area = TabsAreaRect;
            if (area != m_LastTabsArea)
            {
                m_LastTabsArea = area;
                if (TabsAreaRectChanged != null)
                    TabsAreaRectChanged(this, EventArgs.Empty);
            }
        }

        private void Tabs_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (SelectionChanged != null)
                SelectionChanged(this, EventArgs.Empty);
        }

        private int TabAt(Point client)
        {
            for (int i = 0; i < m_Tabs.TabCount; i++)
            {
                if (m_Tabs.GetTabRect(i).Contains(client))
                    return i;
            }
            return -1;
        }

        private void Tabs_MouseUp(object sender, MouseEventArgs e)
        {
            int index = TabAt(e.Location);
            if (index < 0)
                return;
            if (e.Button == MouseButtons.Middle)
            {
                RequestClose(m_Pages[index]);
            }
            else if (e.Button == MouseButtons.Right && HeaderMenuRequested != null)
            {
                SelectedIndex = index;
                HeaderMenuRequested(m_Pages[index], m_Tabs.PointToScreen(e.Location));
            }
        }

        private void Tabs_DrawItem(object sender, DrawItemEventArgs e)
        {
            if (e.Index < 0 || e.Index >= m_Pages.Count)
                return;
            TabPage page = m_Pages[e.Index];
            bool selected = e.Index == m_Tabs.SelectedIndex;
            Color back = selected ? page.SelectTextBackColor : page.InactiveTextBackColor;
            Color fore = selected ? page.SelectTextColor : page.InactiveTextColor;
            if (back.IsEmpty)
                back = SystemColors.Control;
            if (fore.IsEmpty)
                fore = SystemColors.ControlText;
            Rectangle bounds = e.Bounds;
            using (SolidBrush brush = new SolidBrush(back))
                e.Graphics.FillRectangle(brush, bounds);
            int x = bounds.Left + 3;
            if (page.Icon != null)
            {
                e.Graphics.DrawIcon(page.Icon, new Rectangle(x, bounds.Top + (bounds.Height - 16) / 2, 16, 16));
                x += 19;
            }
            Rectangle text = new Rectangle(x, bounds.Top, Math.Max(0, bounds.Right - x - 2), bounds.Height);
            TextRenderer.DrawText(e.Graphics, page.Title, Font, text, fore,
                TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis | TextFormatFlags.SingleLine);
        }
    }
}
