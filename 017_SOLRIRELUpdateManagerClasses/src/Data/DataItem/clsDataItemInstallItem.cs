/*
 * Represents an installable product description. It loads and saves Caption, Vendor and LastUpdate
 * as XML attributes and accepts description, version, update-check, install and component
 * children. Its Version child is cached after first use until ResetData clears it.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using JALREFEN.Enumerations;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemInstallItem : clsDataItemBase
    {
        #region Constructors
        public clsDataItemInstallItem(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, m_SupportedTypeList)
        {
        }
        /// <summary>
        /// Filled before the first instance exists, so the base constructor receives a complete map
        /// from child type names to item classes.
        /// </summary>
        static clsDataItemInstallItem()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();

            m_SupportedTypeList.Add("DESCRIPTION", new clsSupportedType(typeof(clsDataItemDescription), true, true));
            m_SupportedTypeList.Add("VERSION", new clsSupportedType(typeof(clsDataItemVersion), true, true));
            m_SupportedTypeList.Add("UPDATECHECK", new clsSupportedType(typeof(clsDataItemUpdateCheck), true, true));
            m_SupportedTypeList.Add("INSTALL", new clsSupportedType(typeof(clsDataItemInstall), true, true));
            m_SupportedTypeList.Add("COMPONENT", new clsSupportedType(typeof(clsDataItemComponent), true, true));
        }
        #endregion Constructors

        #region Methodes
        protected override void DoLoadData(XmlElement element)
        {
            m_Caption = GetAttributeValue(element, CCAPTION, "");
            m_Vendor = GetAttributeValue(element, CVENDOR, "");
            // A missing LastUpdate stays null instead of becoming a default date.
            m_LastUpdate = GetAttributeValue(element, CLASTUPDATE, (DateTime?)null);
            base.DoLoadData(element);
        }
        protected override void ResetData()
        {
            base.ResetData();
            // Cleared under the same lock the Version getter uses, so the next Version read
            // fetches the child again.
            lock (LockObject)
            {
                m_Version = null;
            }
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);

            WriteAttributeValue(wrt, CCAPTION, m_Caption);
            WriteAttributeValue(wrt, CVENDOR, m_Vendor);
            WriteAttributeValue(wrt, CLASTUPDATE, m_LastUpdate);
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
        public DateTime? LastUpdate
        {
            get { return m_LastUpdate; }
        }
        public clsDataItemVersion Version
        {
            get
            {
                // Prevents two threads from both looking up and assigning the child. Once set, the
                // same instance is returned until ResetData.
                lock (LockObject)
                {
                    if (m_Version == null)
                        m_Version = GetItem<clsDataItemVersion>();
                }
                return m_Version;
            }
        }
        #endregion Properties

        #region Constants
        private const string CCAPTION = "Caption";
        private const string CVENDOR = "Vendor";
        private const string CLASTUPDATE = "LastUpdate";
        #endregion Constants

        #region Fields
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        private string m_Caption = "";
        private string m_Vendor = "";
        /// <summary>
        /// Cache for the Version property; null means not yet looked up.
        /// </summary>
        private clsDataItemVersion m_Version;
        private DateTime? m_LastUpdate = null;
        #endregion Fields
    }
}
