// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.ComponentModel;
using System.Windows.Forms;
using Crownwood.DotNetMagic.Internal;

namespace Crownwood.DotNetMagic.Docking
{
    /// <summary>
    /// Area docked at one edge of the container (or filling a floating form) that holds windows,
    /// one above the other for the left, right and floating zones and side by side for the top
    /// and bottom ones, with resize bars between them.
    /// </summary>
    [ToolboxItem(false)]
    public class Zone : Panel
    {
        private readonly State m_State;
        private readonly SpacedPanel m_Panel;
        private readonly WindowCollection m_Windows = new WindowCollection();

        /// <summary>Splitter beside a docked zone.</summary>
        internal Splitter Splitter;

        /// <summary>Form that holds a floating zone.</summary>
        internal FloatingForm Form;

        internal Zone(State state)
        {
            m_State = state;
            m_Panel = new SpacedPanel();
            m_Panel.Dock = DockStyle.Fill;
            m_Panel.Horizontal = state == State.DockTop || state == State.DockBottom;
            Controls.Add(m_Panel);
        }

        public State State
        {
            get { return m_State; }
        }

        public WindowCollection Windows
        {
            get { return m_Windows; }
        }

        internal void InsertWindow(int index, Window window, double weight)
        {
            if (index < 0 || index > m_Windows.Count)
                index = m_Windows.Count;
            m_Windows.Insert(index, window);
            window.ParentZone = this;
            m_Panel.InsertItem(index, window, weight);
        }

        internal void RemoveWindow(Window window)
        {
            m_Windows.Remove(window);
            m_Panel.RemoveItem(window);
            window.ParentZone = null;
        }

        internal double WeightOf(Window window)
        {
            return m_Panel.GetWeight(window);
        }

        internal void SetWeight(Window window, double weight)
        {
            m_Panel.SetWeight(window, weight);
        }
    }
}
