/*
 * Describes the VERSION element of an install item: an offered version string and a date as
 * attributes, plus VERSIONINFO_VERSION and VERSIONINFO_DATE children that say where to read the
 * locally installed version and date. GetLocalVersionInfo reads each child through its registry
 * check and joins the results into one display string. The VersionInfoVersion and VersionInfoDate
 * properties fetch their child once and cache it under the base lock. ResetData clears both
 * caches.
 */
using System;
using System.Collections.Generic;
using PWUtil5;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    [System.Xml.Serialization.XmlRoot(ElementName = CELEMENT_VERSION)]
    public class clsDataItemVersion : clsDataItemBase
    {
        /// <summary>
        /// Filled by the static constructor with the two version-info element names and passed to
        /// both base constructors.
        /// </summary>
        static Dictionary<string, clsSupportedType> m_SupportedTypeList;

        /// <summary>
        /// Example: if only the version child yields 5.0, the result is "5.0"; if both yield values
        /// A and B, it is "A / B"; if neither yields a value, it is "-/-".
        /// </summary>
        public static string GetLocalVersionInfo(clsDataItemVersion versiondataitem)
        {
            string ret = "";

            #region check for VERSIONINFO_VERSION

            object info = null;
            // Children are fetched by element name, so this lookup and the date lookup use the
            // same item type with different names.
            info = GetVersionInfoValue(versiondataitem.GetItem<clsDataItemVersionInfoVersion>(clsDataItemVersion.CELEMENT_VERSIONINFO_VERSION));
            if (info != null)
            {
                ret = info.ToString();
            }

            #endregion

            #region check for VERSIONINFO_DATE
            // The date child is requested as clsDataItemVersionInfoVersion, which
            // clsDataItemVersionInfoDate derives from, so one reader serves both.
            info = GetVersionInfoValue(versiondataitem.GetItem<clsDataItemVersionInfoVersion>(clsDataItemVersion.CELEMENT_VERSIONINFO_DATE));
            if (info != null)
            {
                // The separator is added only when version text is already present, so a date on
                // its own appears without it.
                if (ret != "") {ret += " / ";}
                ret += info.ToString();
            }
            #endregion

            // A placeholder, so callers never get an empty string when neither child gave text.
            if (ret == "")
            {
                ret = "-/-";
            }

            return ret;
        }

        /// <summary>
        /// Returns the raw registry value for a REGKEY check and null for any other check type; the
        /// REGKEY child is looked up by its element name.
        /// </summary>
        private static object GetVersionInfoValue(clsDataItemVersionInfoVersion info)
        {
            object retVal = null;

            switch (info.CheckType)
            {
                case enumCheckType.REGKEY:
                    {
                        retVal = clsDataItemRegKey.TryReadRegistryItem(info.GetItem<clsDataItemRegKey>(
                            CELEMENT_REGKEY
                            ));
                    }
                    break;
            }
            return retVal;
        }

        /// <summary>
        /// Runs before the first instance is built, so the table passed to the base constructors is
        /// already filled.
        /// </summary>
        static clsDataItemVersion()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add(CELEMENT_VERSIONINFO_VERSION, new clsSupportedType(typeof(clsDataItemVersionInfoVersion), true, true));
            m_SupportedTypeList.Add(CELEMENT_VERSIONINFO_DATE, new clsSupportedType(typeof(clsDataItemVersionInfoDate), true, true));
        }


        private string m_DateString = "";
        string m_Version;
        /// <summary>
        /// Caches for the two info properties; null means not looked up yet, or cleared by
        /// ResetData.
        /// </summary>
        clsDataItemVersionInfoVersion m_VersionInfoVersion;
        clsDataItemVersionInfoDate m_VersionInfoDate;

        public clsDataItemVersion()
            : base(m_SupportedTypeList)
        {
        }

        public clsDataItemVersion(string name)
            : base(name, m_SupportedTypeList)
        {
        }

        /// <summary>
        /// Clears both caches after the base reset and under the same lock the getters take, so the
        /// next reads fetch the children again.
        /// </summary>
        protected override void ResetData()
        {
            base.ResetData();
            lock (LockObject)
            {
                m_VersionInfoDate = null;
                m_VersionInfoVersion = null;
            }
        }

        /// <summary>
        /// Gets or sets the version of this item
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string Version
        {
            get { return m_Version; }
            set { m_Version = value; }
        }


        /// <summary>
        /// Gets the date of the version
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public DateTime? Date
        {
            // Parsed on every read from the stored text by the base ParseDate; only DateString is
            // serialized.
            get { return ParseDate(m_DateString); }
        }

        /// <summary>
        /// Gets or sets the date of the version as text
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Date")]
        public string DateString
        {
            get { return m_DateString; }
            set { m_DateString = value; }
        }


        [System.Xml.Serialization.XmlIgnore]
        public clsDataItemVersionInfoVersion VersionInfoVersion
        {
            get
            {
                lock (LockObject)
                {
                    // Looked up by type on the first read and kept; a null result is not cached,
                    // so the lookup is repeated on the next read.
                    if (m_VersionInfoVersion == null)
                    {
                        m_VersionInfoVersion = GetItem<clsDataItemVersionInfoVersion>();
                    }
                }
                return m_VersionInfoVersion;
            }
        }
        [System.Xml.Serialization.XmlIgnore]
        public clsDataItemVersionInfoDate VersionInfoDate
        {
            get
            {
                lock (LockObject)
                {
                    // Same lazy, locked lookup as VersionInfoVersion, but for the date child type.
                    if (m_VersionInfoDate == null)
                    {
                        m_VersionInfoDate = GetItem<clsDataItemVersionInfoDate>();
                    }
                }
                return m_VersionInfoDate;
            }
        }




    }
}
