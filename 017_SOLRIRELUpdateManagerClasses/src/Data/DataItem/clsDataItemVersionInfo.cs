/*
 * Version description nodes. clsDataItemVersionInfoVersion holds a CheckType and REGKEY children,
 * from which a value for the local installation is read. clsDataItemVersion holds Version and Date
 * attributes plus VERSIONINFO_VERSION and VERSIONINFO_DATE children. GetLocalVersionInfo looks up
 * both children by name, gets each value through GetVersionInfoValue, and joins the non-null
 * results with " / ", or returns "-/-" when neither gives a value.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemVersionInfoVersion: clsDataItemBase
    {
        #region Fields

        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        private enumCheckType m_CheckType;

        #endregion

        #region Ctor

        static clsDataItemVersionInfoVersion()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add("REGKEY", new clsSupportedType(typeof(clsDataItemRegKey),
                true, true));
        }

        public clsDataItemVersionInfoVersion(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, m_SupportedTypeList)
        {
        }

        #endregion

        #region Save- and Load-Functions

        protected override void DoLoadData(XmlElement element)
        {
            // The current value is the default, so a missing or unknown CheckType keeps the
            // previous one.
            m_CheckType = GetAttributeValue(element, "CheckType", m_CheckType);
        }

        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);
            // Always written, since an enum name is never empty.
            WriteAttributeValue(wrt, "CheckType", m_CheckType.ToString());
        }

        #endregion

        #region Properties

        public enumCheckType CheckType
        {
            get { return m_CheckType; }
        }

        #endregion
    }

    public class clsDataItemVersion : clsDataItemBase
    {
        #region Fields

        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        /// <summary>
        /// Null until a load runs; DoLoadData then sets it to "" when the attribute is missing.
        /// </summary>
        private string m_Version;
        private DateTime? m_Date = null;
        private clsDataItemVersionInfoVersion m_VersionInfoVersion = null;
        private clsDataItemVersionInfoDate m_VersionInfoDate = null;

        #endregion

        #region Functions

        /// <summary>
        /// If the first value gives A and the second gives B, the result is "A / B"; if only one
        /// gives a value, just that value is returned; if neither does, "-/-".
        /// </summary>
        public static string GetLocalVersionInfo(clsDataItemVersion versiondataitem)
        {
            string text = "";
            object val = null;

            // Children loaded without an Id attribute are keyed by their element name, which this
            // lookup relies on; a missing child is created and stored, and its CheckType is the
            // enum's default.
            val = GetVersionInfoValue(versiondataitem.GetItem<clsDataItemVersionInfoVersion>
                ("VERSIONINFO_VERSION"));
            if (val != null)
            {
                text = val.ToString();
            }

            // The entry under VERSIONINFO_DATE is used only if it is a
            // clsDataItemVersionInfoVersion; otherwise GetItem removes it and stores a new one.
            val = GetVersionInfoValue(versiondataitem.GetItem<clsDataItemVersionInfoVersion>
                ("VERSIONINFO_DATE"));
            if (val != null)
            {
                if (text != "")
                {
                    text += " / ";
                }
                text += val.ToString();
            }

            if (text == "")
            {
                text = "-/-";
            }
            return text;
        }

        private static object GetVersionInfoValue(clsDataItemVersionInfoVersion info)
        {
            object val = null;
            // Only REGKEY is handled; any other CheckType yields null, which the caller treats as
            // no value.
            switch (info.CheckType)
            {
                case enumCheckType.REGKEY:
                    // Looks up the REGKEY child by that key, and GetItem creates it if it is
                    // missing.
                    val = clsDataItemRegKey.TryReadRegistryItem(info.GetItem<clsDataItemRegKey>
                        ("REGKEY"), null);
                    break;
            }
            return val;
        }

        #endregion

        #region Ctor

        static clsDataItemVersion()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add("VERSIONINFO_VERSION", new clsSupportedType(
                typeof(clsDataItemVersionInfoVersion), true, true));

            m_SupportedTypeList.Add("VERSIONINFO_DATE", new clsSupportedType(
                typeof(clsDataItemVersionInfoDate), true, true));

        }

        public clsDataItemVersion(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, m_SupportedTypeList)
        {
        }

        #endregion

        #region Loading-/Saving-Functions

        protected override void DoLoadData(XmlElement element)
        {
            // Version falls back to "", so a reload without the attribute clears it, while Date
            // keeps its previous value when its attribute is missing.
            m_Version = GetAttributeValue(element, "Version", "");
            m_Date = GetAttributeValue(element, "Date", m_Date);
        }

        protected override void ResetData()
        {
            // Also drops the cached children, so the properties below fetch them again from the
            // reloaded list.
            base.ResetData();
            lock (LockObject)
            {
                m_VersionInfoDate = null;
                m_VersionInfoVersion = null;
            }
        }

        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);
            WriteAttributeValue(wrt, "Version", m_Version);
            // Date is written in the full timestamp format and left out when null; Version is left
            // out when null or empty.
            WriteAttributeValue(wrt, "Date", m_Date);
        }

        #endregion

        #region Properties

        public string Version
        {
            get { return m_Version; }
        }

        public DateTime? Date
        {
            get { return m_Date; }
        }

        public clsDataItemVersionInfoVersion VersionInfoVersion
        {
            get
            {
                // Cached under the lock; GetItem returns the first child assignable to the type,
                // or creates one keyed by the type name and stores it.
                lock (LockObject)
                {
                    if (m_VersionInfoVersion == null)
                    {
                        m_VersionInfoVersion = this.GetItem<clsDataItemVersionInfoVersion>();
                    }
                }
                return m_VersionInfoVersion;
            }
        }

        public clsDataItemVersionInfoDate VersionInfoDate
        {
            get
            {
                // Same lazy lookup as VersionInfoVersion, but for the first child assignable to
                // clsDataItemVersionInfoDate.
                lock (LockObject)
                {
                    if (m_VersionInfoDate == null)
                    {
                        m_VersionInfoDate = this.GetItem<clsDataItemVersionInfoDate>();
                    }
                }
                return m_VersionInfoDate;
            }
        }

        #endregion
    }
}
