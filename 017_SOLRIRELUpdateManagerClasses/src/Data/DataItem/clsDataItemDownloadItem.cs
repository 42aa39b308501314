/*
 * Represents one downloadable entry from the server list. It loads and saves Caption, Vendor,
 * LastUpdate and LocalFileId as XML attributes and accepts the child types registered in its
 * static map. The install description is fetched lazily through GetItem and cached until ResetData
 * clears it. The local progress record lives in its own .pwupd file in the update manager's local
 * cache, named by LocalFileId. InitializeLocalInstallItem loads that file or creates it, first
 * assigning and persisting a new id when none exists. Both cached children are guarded by the base
 * LockObject.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using JALREFEN.Enumerations;
using PWUtil5;
using System.IO;
using SOLRIREL.UpdateManager.Classes.Data.DataFile;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemDownloadItem : clsDataItemBase
    {
        #region Constructors
        public clsDataItemDownloadItem(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, m_SupportedTypeList)
        {
        }
        /// <summary>
        /// Runs before the first instance is built, so the map is already filled when the instance
        /// constructor hands it to the base class. Keys are the child type names this item accepts,
        /// each mapped to the class registered for it.
        /// </summary>
        static clsDataItemDownloadItem()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();

            m_SupportedTypeList.Add("LOCALSTATE", new clsSupportedType(typeof(clsDataItemLocalState), false, true));
            m_SupportedTypeList.Add("FILE", new clsSupportedType(typeof(clsDataItemFile), true, true));
            m_SupportedTypeList.Add("TEXT", new clsSupportedType(typeof(clsDataItemText), true, true));
            m_SupportedTypeList.Add("INSTALLITEM", new clsSupportedType(typeof(clsDataItemInstallItem), false, true));
        }
        #endregion Constructors

        #region Methodes
        protected override void DoLoadData(XmlElement element)
        {
            m_Caption = GetAttributeValue(element, CCAPTION, "");
            m_Vendor = GetAttributeValue(element, CVENDOR, "");
            m_LastUpdate = GetAttributeValue(element, CLASTUPDATE, (DateTime?)null);
            // Null when the attribute is absent; InitializeLocalInstallItem then assigns one.
            m_LocalFileId = GetAttributeValue(element, "LocalFileId", (string)null);
            base.DoLoadData(element);
        }
        /// <summary>
        /// Builds the local install record once per load. ret is assigned only on that first pass,
        /// so a later call returns null while LocalInstallItem returns the cached record.
        /// </summary>
        public clsDataItemLocalInstallItem InitializeLocalInstallItem()
        {
            clsDataItemLocalInstallItem ret = null;
            lock (LockObject)
            {
                if (m_LocalInstallItem == null)
                {
                    if (m_LocalFileId == null)
                    {
                        // A fresh GUID becomes the cache file name. Saving the server file stores
                        // the id so the same cache file is found on the next load.
                        m_LocalFileId = Guid.NewGuid().ToString();
                        UpdateManager.SaveServerFile();
                    }
                    string localfile = Path.Combine(UpdateManager.LocalCachePath, m_LocalFileId + ".pwupd");
                    clsDataFileLocalInstallItem itemdatafile = null;
                    if (File.Exists(localfile))
                    {
                        // A damaged or unreadable cache file is reported, and a new record is then
                        // written over it below instead of failing.
                        try
                        {
                            itemdatafile = new clsDataFileLocalInstallItem(UpdateManager);
                            itemdatafile.LoadData(localfile);
                            ret = itemdatafile.GetItem<clsDataItemLocalInstallItem>();
                        }
                        catch (Exception ex)
                        {
                            PWDebug.ShowException(ex);
                        }
                    }
                    // Example: id abc gives file abc.pwupd. If that file is missing or its load
                    // failed, a record with that id is created, given this item's Caption and
                    // written to the cache folder at once.
                    if (ret == null)
                    {
                        itemdatafile = new clsDataFileLocalInstallItem(UpdateManager);
                        itemdatafile.Filename = m_LocalFileId + ".pwupd";
                        ret = itemdatafile.GetItem<clsDataItemLocalInstallItem>(m_LocalFileId);
                        ret.Caption = m_Caption;
                        itemdatafile.SaveDataToFile(UpdateManager.LocalCachePath);
                    }
                    m_LocalInstallItem = ret;
                }
            }
            return ret;
        }
        /// <summary>
        /// Dropping the cached children makes InstallItem and LocalInstallItem look them up again.
        /// LocalFileId is kept, so the same cache file is reused.
        /// </summary>
        protected override void ResetData()
        {
            base.ResetData();
            lock (LockObject)
            {
                m_InstallItem = null;
                m_LocalInstallItem = null;
            }
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);

            WriteAttributeValue(wrt, CCAPTION, m_Caption);
            WriteAttributeValue(wrt, CVENDOR, m_Vendor);
            WriteAttributeValue(wrt, CLASTUPDATE, m_LastUpdate);
            WriteAttributeValue(wrt, "LocalFileId", m_LocalFileId);
        }
        #endregion Methodes

        #region Properties
        public string Caption
        {
            get { return m_Caption; }
        }
        public clsDataItemInstallItem InstallItem
        {
            get
            {
                // The lock keeps two threads from both looking up and assigning the child.
                lock (LockObject)
                {
                    if (m_InstallItem == null)
                        m_InstallItem = GetItem<clsDataItemInstallItem>();
                }
                return m_InstallItem;
            }
        }
        public DateTime? LastUpdate
        {
            get { return m_LastUpdate; }
        }
        public clsDataItemLocalInstallItem LocalInstallItem
        {
            get
            {
                // Initializes on first read; the result comes from the cached field, not from the
                // method's return value.
                if (m_LocalInstallItem == null)
                    InitializeLocalInstallItem();
                return m_LocalInstallItem;
            }
        }
        public string Vendor
        {
            get { return m_Vendor; }
        }
        public string LocalFileId
        {
            get { return m_LocalFileId; }
            set { m_LocalFileId = value; }
        }
        #endregion Properties

        #region Constants
        private const string CCAPTION = "Caption";
        private const string CVENDOR = "Vendor";
        private const string CLASTUPDATE = "LastUpdate";
        #endregion Constants

        #region Fields
        private string m_Caption = "";
        private DateTime? m_LastUpdate = null;
        private string m_Vendor = "";
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        private clsDataItemInstallItem m_InstallItem;
        private string m_LocalFileId = null;
        private clsDataItemLocalInstallItem m_LocalInstallItem = null;
        #endregion Fields
    }
}
