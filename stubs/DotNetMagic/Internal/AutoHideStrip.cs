// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Docking;

namespace Crownwood.DotNetMagic.Internal
{
    /// <summary>Strip along one edge of the container with a tab for each auto-hidden window of that edge.</summary>
    internal class AutoHideStrip : Panel
    {
        internal readonly State Edge;
        private readonly DockingManager m_Manager;
        private readonly List<AutoHideTab> m_Tabs = new List<AutoHideTab>();

        internal AutoHideStrip(DockingManager manager, State edge)
        {
            m_Manager = manager;
            Edge = edge;
            BackColor = SystemColors.ControlLight;
            switch (edge)
            {
                case State.DockLeft:
                    Dock = DockStyle.Left;
                    Width = 24;
                    break;
                case State.DockRight:
                    Dock = DockStyle.Right;
                    Width = 24;
                    break;
                case State.DockTop:
                    Dock = DockStyle.Top;
                    Height = 24;
                    break;
                default:
                    Dock = DockStyle.Bottom;
                    Height = 24;
                    break;
            }
            Visible = false;
        }

        private bool Vertical
        {
            get { return Edge == State.DockLeft || Edge == State.DockRight; }
        }

        internal IList<WindowContent> Windows
        {
            get
            {
                List<WindowContent> windows = new List<WindowContent>();
                foreach (AutoHideTab tab in m_Tabs)
                    windows.Add(tab.Window);
                return windows;
            }
        }

        internal bool Contains(WindowContent window)
        {
            return Find(window) != null;
        }

        internal void AddTab(WindowContent window)
        {
            AutoHideTab tab = new AutoHideTab(window, Vertical);
            tab.Click += delegate { m_Manager.ToggleSlideOut(window); };
            m_Tabs.Add(tab);
            Controls.Add(tab);
            Visible = true;
            PerformLayout();
        }

        internal void RemoveTab(WindowContent window)
        {
            AutoHideTab tab = Find(window);
            if (tab == null)
                return;
            m_Tabs.Remove(tab);
            Controls.Remove(tab);
            tab.Dispose();
            Visible = m_Tabs.Count > 0;
            PerformLayout();
        }

        internal void RefreshTab(WindowContent window)
        {
            AutoHideTab tab = Find(window);
            if (tab != null)
            {
                tab.UpdateSize();
                PerformLayout();
            }
        }

        private AutoHideTab Find(WindowContent window)
        {
            foreach (AutoHideTab tab in m_Tabs)
            {
                if (ReferenceEquals(tab.Window, window))
                    return tab;
            }
            return null;
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            int pos = 2;
            foreach (AutoHideTab tab in m_Tabs)
            {
                if (Vertical)
                {
                    tab.Location = new Point(1, pos);
                    pos += tab.Height + 2;
                }
                else
                {
                    tab.Location = new Point(pos, 1);
                    pos += tab.Width + 2;
                }
            }
        }
    }
}
