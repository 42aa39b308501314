/*
 * Tracks the local download and install progress of one item: download state, cached file name and
 * expected size, when the state or file last changed, and the last error with its time.
 * SaveChanges writes the data to its own .pwupd file in the update manager's local cache. Progress
 * compares the cached file's size on disk with the expected size. State, file and error changes
 * stamp their dates, so they go through SetState, SetLocalFile and Error.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using JALREFEN.Enumerations;
using System.IO;
using SOLRIREL.UpdateManager.Classes.Data.DataFile;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemLocalInstallItem : clsDataItemBase
    {
        #region Constructors
        public clsDataItemLocalInstallItem(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, m_SupportedTypeList)
        {
        }
        static clsDataItemLocalInstallItem()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();

            m_SupportedTypeList.Add("INSTALL", new clsSupportedType(typeof(clsDataItemInstall), true, true));
        }

        #endregion Constructors

        #region Methodes
        protected override void DoLoadData(XmlElement element)
        {
            m_Caption = GetAttributeValue(element, "Caption", "");
            m_Date = GetAttributeValue(element, "Date", (DateTime?)null);
            m_Error = GetAttributeValue(element, "Error", "");
            m_ErrorDate = GetAttributeValue(element, "ErrorDate", (DateTime?)null);
            // A missing State keeps the current value, which is the enum default on a new object.
            m_State = GetAttributeValue<QuaneVelEnumUpdateInfoDownloadState>(element, "State", m_State);
            m_LocalFile = GetAttributeValue(element, "LocalFile", "");
            // Expected download size in bytes. A value of 0 means unknown and makes Progress
            // report 0.
            m_LocalFileSize = GetAttributeValue(element, "LocalFileSize", 0L);
        }
        /// <summary>
        /// The data file is created on the first save, named after Id, with this item set as its
        /// content. Later saves reuse it and overwrite the same cache file.
        /// </summary>
        public void SaveChanges()
        {
            lock (LockObject)
            {
                if (m_File == null)
                {
                    m_File = new clsDataFileLocalInstallItem(UpdateManager);
                    m_File.Filename = Id + ".pwupd";
                    m_File.SetItem(this, Id);
                }
                m_File.SaveDataToFile(UpdateManager.LocalCachePath);
            }
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);
            WriteAttributeValue(wrt, "Caption", m_Caption);
            WriteAttributeValue(wrt, "Date", m_Date);
            WriteAttributeValue(wrt, "Error", m_Error);
            WriteAttributeValue(wrt, "ErrorDate", m_ErrorDate);
            WriteAttributeValue(wrt, "State", m_State.ToString());
            WriteAttributeValue(wrt, "LocalFile", m_LocalFile);
            WriteAttributeValue(wrt, "LocalFileSize", m_LocalFileSize.ToString());
        }
        /// <summary>
        /// Sets the cached file name and expected size and stamps Date. A call without a size
        /// leaves LocalFileSize at 0, so Progress stays 0.
        /// </summary>
        public void SetLocalFile(string filename, long filesize = 0)
        {
            m_LocalFile = filename;
            m_LocalFileSize = filesize;
            m_Date = DateTime.Now;
        }
        /// <summary>
        /// Only a real state change stamps Date and, unless reseterror is false, clears Error and
        /// with it ErrorDate. Setting the current state again changes nothing.
        /// </summary>
        public void SetState(QuaneVelEnumUpdateInfoDownloadState value, bool reseterror = true)
        {
            if (m_State != value)
            {
                m_State = value;
                m_Date = DateTime.Now;
                if (reseterror)
                    Error = "";
            }
        }
        #endregion Methodes

        #region Properties
        public string Caption
        {
            get { return m_Caption; }
            set { m_Caption = value; }
        }
        public string LocalFile
        {
            get { return m_LocalFile; }
        }
        public long LocalFileSize
        {
            get { return m_LocalFileSize; }
        }
        public DateTime? Date
        { get { return m_Date; } }
        public DateTime? ErrorDate
        { get { return m_ErrorDate; } }
        public string Error
        {
            get { return m_Error; }
            set
            {
                m_Error = value;
                // Any non-empty text stamps ErrorDate with the current time. Null or empty clears
                // ErrorDate, so IsErrorPending turns false.
                if (!string.IsNullOrEmpty(m_Error))
                    m_ErrorDate = DateTime.Now;
                else
                    m_ErrorDate = null;
            }
        }
        /// <summary>
        /// Percentage of the expected size already on disk; for example, 512 of 2048 bytes gives
        /// 25. The value is not clamped, so a cached file larger than LocalFileSize yields more
        /// than 100.
        /// </summary>
        public float Progress
        {
            get
            {
                float ret = 0;
                if (m_LocalFileSize > 0 && m_LocalFile != "")
                {
                    ret = (((float)DonwloadSize / m_LocalFileSize) * 100);
                }
                return ret;
            }
        }
        /// <summary>
        /// Reads the current length of the cached file on every call. A missing file, an empty
        /// LocalFile or any file-system error yields 0.
        /// </summary>
        public long DonwloadSize
        {
            get
            {
                long ret = 0;
                if (m_LocalFile != "")
                {
                    try
                    {
                        string localfile = Path.Combine(UpdateManager.LocalCachePath, m_LocalFile);
                        if (File.Exists(localfile))
                            ret = (new FileInfo(localfile).Length);
                    }
                    catch { } //Fehler werden ignoriert
                }
                return ret;
            }
        }
        public bool IsErrorPending
        {
            get
            {
                return !string.IsNullOrEmpty(m_Error);
            }
        }
        public QuaneVelEnumUpdateInfoDownloadState State
        {
            get
            {
                return m_State;
            }
        }
        #endregion Properties

        #region Fields
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        private string m_Caption = "";
        private DateTime? m_Date = null;
        private string m_Error = "";
        private DateTime? m_ErrorDate = null;
        private string m_LocalFile = "";
        private clsDataFileLocalInstallItem m_File;
        private long m_LocalFileSize = 0;
        private QuaneVelEnumUpdateInfoDownloadState m_State;
        #endregion Fields
    }
}
