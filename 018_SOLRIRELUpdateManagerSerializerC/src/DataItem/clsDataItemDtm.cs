using System;
using System.Collections.Generic;
using SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem;
using System.Xml.Serialization;
using System.Xml;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    /// <summary>
    /// A catalogue entry with a DTM id, version and date; it has no child elements, since its
    /// supported list stays empty.
    /// </summary>
    [XmlRoot(ElementName = CELEMENT_DTM)]
    public class clsDataItemDtm : clsDataItemBase
    {
        string m_DtmId = "";
        string m_DateString = "";
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        /// <summary>
        /// The list is empty but must exist, because the base constructor takes the supported
        /// types.
        /// </summary>
        static clsDataItemDtm()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
        }

        public clsDataItemDtm()
            : base(m_SupportedTypeList)
        {
        }

        public clsDataItemDtm(string name)
            : base(name, m_SupportedTypeList)
        {
        }

        /// <summary>
        /// Gets or sets the dtm Id
        /// </summary>
        [XmlAttribute]
        public string DtmId
        {
            get { return m_DtmId; }
            set { m_DtmId = value; }
        }

        string m_Version;



        /// <summary>
        /// Gets the date of the version
        /// </summary>
        [XmlIgnore]
        public DateTime? Date
        {
            // Only the text form is serialized; this parses it on every read.
            get { return ParseDate(m_DateString); }
        }

        /// <summary>
        /// Gets or sets the date of the version as text
        /// </summary>
        [XmlAttribute(AttributeName = "Date")]
        public string DateString
        {
            get { return m_DateString; }
            set { m_DateString = value; }
        }

        /// <summary>
        /// Gets or sets the version of this item
        /// </summary>
        [XmlAttribute]
        public string Version
        {
            get { return m_Version; }
            set { m_Version = value; }
        }
    }
}
