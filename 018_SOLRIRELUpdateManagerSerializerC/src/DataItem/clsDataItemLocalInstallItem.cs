/*
 * Holds the local download state of one installable item: the local file and its size, a download
 * state, the time of the last change, and the latest error text with its time. SetLocalFile and
 * SetState stamp Date with the current time, and setting Error stamps or clears ErrorDate.
 * SaveChanges creates a clsDataFileLocalInstallItem named after the item Id, once per instance,
 * and hands this item to it.
 */
using System;
using System.Collections.Generic;
using JALREFEN.Enumerations;
using PWUtil5;
using JALREFEN.Interfaces;
using SOLRIREL.UpdateManager.Serializer.Classes.Data.DataFile;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    public class clsDataItemLocalInstallItem : clsDataItemBase
    {
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

        static clsDataItemLocalInstallItem()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add(CELEMENT_INSTALL, new clsSupportedType(typeof(clsDataItemInstall), true, true));
        }

        string m_Caption = "";
        DateTime? m_Date = null;
        string m_Error = "";
        DateTime? m_ErrorDate = null;
        string m_LocalFile = "";
        /// <summary>
        /// Created lazily by SaveChanges and kept for the life of this item.
        /// </summary>
        clsDataFileLocalInstallItem m_File;

        long m_LocalFileSize;
        QuaneVelEnumUpdateInfoDownloadState m_State;


        public clsDataItemLocalInstallItem(string name)
            : base(name, m_SupportedTypeList)
        {
        }

        /// <summary>
        /// Runs under the base lock, so concurrent calls create only one file object; once it
        /// exists, later calls do nothing.
        /// </summary>
        public void SaveChanges()
        {
            lock (LockObject)
            {
                if (m_File==null)
                {
                    m_File = new clsDataFileLocalInstallItem();
                    // Example: an item with Id "abc" gets the file name "abc.pwupd".
                    m_File.Filename = Id + ".pwupd";
                    m_File.SetItem(this, Id);
                }
            }
        }

        /// <summary>
        /// filesize defaults to 0 when the caller does not know it; Date records when the file was
        /// set.
        /// </summary>
        public void SetLocalFile(string filename, long filesize = 0)
        {
            m_LocalFile = filename;
            m_LocalFileSize = filesize;
            m_Date = DateTime.Now;
        }

        /// <summary>
        /// Only a real change of state updates Date and, unless reseterror is false, clears Error
        /// through its setter, which also nulls ErrorDate; setting the same state again changes
        /// nothing.
        /// </summary>
        public void SetState(QuaneVelEnumUpdateInfoDownloadState value, bool reseterror = true)
        {
            if (m_State != value)
            {
                m_State = value;
                m_Date = DateTime.Now;
                if (reseterror)
                {
                    Error = "";
                }
            }
        }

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
        {
            get { return m_Date; }
        }

        public DateTime? ErrorDate
        {
            get { return m_ErrorDate; }
        }


        public string Error
        {
            get { return m_Error; }
            set
            {
                m_Error = value;
                // Null and empty both count as no error: ErrorDate becomes null and IsErrorPending
                // reads false.
                if (!string.IsNullOrEmpty(m_Error))
                {
                    m_ErrorDate = DateTime.Now;
                }
                else
                {
                    m_ErrorDate = null;
                }
            }
        }

        public bool IsErrorPending
        {
            get { return !string.IsNullOrEmpty(m_Error); }
        }

        public QuaneVelEnumUpdateInfoDownloadState State
        {
            get { return m_State; }
        }
    }
}
