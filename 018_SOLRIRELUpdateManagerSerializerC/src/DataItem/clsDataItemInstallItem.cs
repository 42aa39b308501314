/*
 * Describes an installable item that serializes as the INSTALLITEM element, with Caption and
 * Vendor attributes and child items. A static table maps each child element name to its item type
 * and is passed to the base class. The Version property looks up the VERSION child through the
 * base GetItem and caches it under the base lock. ResetData clears that cache, so the next read
 * looks the child up again.
 */
using System;
using System.Collections.Generic;
using SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem;
using System.Xml.Serialization;
using System.Xml;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    [XmlRoot(ElementName = CELEMENT_INSTALLITEM)]
    public class clsDataItemInstallItem : clsDataItemBase
    {
        private const string CCAPTION = "Caption";
        private const string CVENDOR = "Vendor";
        private const string CLASTUPDATE = "LastUpdate";
        /// <summary>
        /// Shared by every instance and filled once in the static constructor: child element name
        /// to the item type the base class is given for it.
        /// </summary>
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        static clsDataItemInstallItem()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add(CELEMENT_DESCRIPTION, new clsSupportedType(typeof(clsDataItemDescription), true, true));
            m_SupportedTypeList.Add(CELEMENT_VERSION, new clsSupportedType(typeof(clsDataItemVersion), true, true));
            m_SupportedTypeList.Add(CELEMENT_UPDATECHECK, new clsSupportedType(typeof(clsDataItemUpdateCheck), true, true));
            m_SupportedTypeList.Add(CELEMENT_INSTALL, new clsSupportedType(typeof(clsDataItemInstall), true, true));
            m_SupportedTypeList.Add(CELEMENT_COMPONENT, new clsSupportedType(typeof(clsDataItemComponent), true, true));
            m_SupportedTypeList.Add(CELEMENT_DTM, new clsSupportedType(typeof(clsDataItemDtm), true, true));
        }
        private string m_Caption = "";
        private string m_Vendor = "";
        /// <summary>
        /// Cache behind the Version property; null means not yet looked up, or cleared by
        /// ResetData.
        /// </summary>
        private clsDataItemVersion m_Version = null;

        public clsDataItemInstallItem() : base(m_SupportedTypeList)
        {

        }

        public clsDataItemInstallItem(string id) : base(id, m_SupportedTypeList)
        {
        }

        /// <summary>
        /// Runs the base reset first, then drops the cached version under the same lock the Version
        /// getter takes, so a later read fetches the child again instead of returning an old
        /// object.
        /// </summary>
        protected override void ResetData()
        {
            base.ResetData();
            lock (LockObject)
            {
                m_Version = null;
            }
        }

        /// <summary>
        /// Gets or sets the caption for this item
        /// </summary>
        [XmlAttribute]
        public string Caption
        {
            get { return m_Caption; }
            set { m_Caption = value; }
        }

        /// <summary>
        /// Gets or sets the vendor for this item
        /// </summary>
        [XmlAttribute]
        public string Vendor
        {
            get { return m_Vendor; }
            set { m_Vendor = value; }
        }

        [XmlIgnore]
        public clsDataItemVersion Version
        {
            get
            {
                lock (LockObject)
                {
                    // The lookup runs only while the cache is null, so if GetItem yields null it
                    // is repeated on every read.
                    if (m_Version == null)
                    {
                        m_Version = GetItem<clsDataItemVersion>();
                    }
                }
                return m_Version;
            }
        }

    }
}
