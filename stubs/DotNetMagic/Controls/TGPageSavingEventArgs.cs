// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Xml;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>A page is being saved; what the handler writes to XmlOut comes back on loading.</summary>
    public class TGPageSavingEventArgs : EventArgs
    {
        private readonly TabPage m_TabPage;
        private readonly XmlTextWriter m_XmlOut;

        public TGPageSavingEventArgs(TabPage tabPage, XmlTextWriter xmlOut)
        {
            m_TabPage = tabPage;
            m_XmlOut = xmlOut;
        }

        public TabPage TabPage
        {
            get { return m_TabPage; }
        }

        public XmlTextWriter XmlOut
        {
            get { return m_XmlOut; }
        }
    }
}
