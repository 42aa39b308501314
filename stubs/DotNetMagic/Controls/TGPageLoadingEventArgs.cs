// Stands in for the docking library Crownwood.DotNetMagic (DotNetMagic.dll), which cannot be had.
using System;
using System.Xml;

namespace Crownwood.DotNetMagic.Controls
{
    /// <summary>
    /// A page is being restored from a saved layout. XmlIn stands on the page's custom data
    /// element, whose content the PageSaving handler wrote.
    /// </summary>
    public class TGPageLoadingEventArgs : EventArgs
    {
        private readonly TabPage m_TabPage;
        private readonly XmlTextReader m_XmlIn;

        public TGPageLoadingEventArgs(TabPage tabPage, XmlTextReader xmlIn)
        {
            m_TabPage = tabPage;
            m_XmlIn = xmlIn;
        }

        public TabPage TabPage
        {
            get { return m_TabPage; }
        }

        public XmlTextReader XmlIn
        {
            get { return m_XmlIn; }
        }
    }
}
