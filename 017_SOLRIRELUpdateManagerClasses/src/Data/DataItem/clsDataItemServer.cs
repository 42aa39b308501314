/*
 * Represents a server entry with Caption and Vendor attributes. It accepts local-state, file, text
 * and download-item children, registered in a static map that the base class receives on
 * construction. Its own attributes are read before the base load and written after the base
 * attributes.
 */
using System.Collections.Generic;
using System.Xml;
using JALREFEN.Enumerations;
using PWUtil5;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemServer : clsDataItemBase
    {
        #region Constructors
        public clsDataItemServer(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, m_SupportedTypeList)
        {
        }

        /// <summary>
        /// Runs before any instance constructor, so the map passed to the base already holds its
        /// four entries. Keys are the child type names accepted under a server.
        /// </summary>
        static clsDataItemServer()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();

            m_SupportedTypeList.Add("LOCALSTATE", new clsSupportedType(typeof(clsDataItemLocalState), false, true));
            m_SupportedTypeList.Add("FILE", new clsSupportedType(typeof(clsDataItemFile), true, true));
            m_SupportedTypeList.Add("TEXT", new clsSupportedType(typeof(clsDataItemText), true, true));

            m_SupportedTypeList.Add("DOWNLOADITEM", new clsSupportedType(typeof(clsDataItemDownloadItem), false, true));
        }
        #endregion Constructors

        #region Methodes
        protected override void DoLoadData(XmlElement element)
        {
            // Missing Caption or Vendor attributes load as empty strings.
            m_Caption = GetAttributeValue(element, CCAPTION, "");
            m_Vendor = GetAttributeValue(element, CVENDOR, "");
            base.DoLoadData(element);
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            // Base attributes go first, then Caption and Vendor, in this fixed order.
            base.WriteAttributes(wrt);

            WriteAttributeValue(wrt, CCAPTION, m_Caption);
            WriteAttributeValue(wrt, CVENDOR, m_Vendor);
        }
        #endregion Methodes

        #region Properties
        public string Caption
        {
            get { return m_Caption; }
        }
        public string Vendor
        {
            get { return m_Vendor; }
        }
        #endregion Properties

        #region Constants
        private const string CCAPTION = "Caption";
        private const string CVENDOR = "Vendor";
        #endregion Constants

        #region Fields
        private string m_Caption = "";
        private string m_Vendor = "";
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        #endregion Fields
    }
}
