// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System.ComponentModel;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>Asks whether a page of a TabbedGroups control may close; Cancel keeps it.</summary>
    public class TGCloseRequestEventArgs : CancelEventArgs
    {
        private readonly TabPage m_TabPage;

        public TGCloseRequestEventArgs(TabPage tabPage)
        {
            m_TabPage = tabPage;
        }

        public TabPage TabPage
        {
            get { return m_TabPage; }
        }
    }
}
