/*
 * Represents a server entry whose allowed children are local state, file, text and download items,
 * as listed in a static table handed to the base constructor. Caption and Vendor are read-only
 * here and start as empty strings.
 */
using System.Collections.Generic;
using PWUtil5;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    public class clsDataItemServer : clsDataItemBase
    {
        private const string CCAPTION = "Caption";
        private const string CVENDOR = "Vendor";
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

        static clsDataItemServer()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            // Local state and download item entries are registered with false as the second flag,
            // file and text with true; the base class acts on that flag.
            m_SupportedTypeList.Add(CELEMENT_LOCALSTATE, new clsSupportedType(typeof(clsDataItemLocalState), false, true));
            m_SupportedTypeList.Add(CELEMENT_FILE, new clsSupportedType(typeof(clsDataItemFile), true, true));
            m_SupportedTypeList.Add(CELEMENT_TEXT, new clsSupportedType(typeof(clsDataItemText), true, true));
            m_SupportedTypeList.Add(CELEMENT_DOWNLOADITEM, new clsSupportedType(typeof(clsDataItemDownloadItem), false, true));
        }

        string m_Caption = "";
        string m_Vendor = "";

        public clsDataItemServer(string name)
            : base(name, m_SupportedTypeList)
        {
        }

        /// <summary>
        /// Gets the caption for this item
        /// </summary>
        public string Caption
        {
            get { return m_Caption; }
        }

        /// <summary>
        /// Gets the vendor for this item
        /// </summary>
        public string Vendor
        {
            get { return m_Vendor; }
        }
    }
}
