/*
 * Declares the two version-info children of a VERSION element. Each carries a CheckType attribute
 * and may hold a REGKEY child that gives the place the value is read from.
 * clsDataItemVersionInfoDate changes only the XML element name and inherits the check type and
 * REGKEY support.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using PWUtil5;
using JALREFEN.Enumerations;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    [XmlRoot(ElementName = CELEMENT_VERSIONINFO_VERSION)]
    public class clsDataItemVersionInfoVersion : clsDataItemBase
    {

        static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        static clsDataItemVersionInfoVersion()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add(CELEMENT_REGKEY, new clsSupportedType(typeof(clsDataItemRegKey), true, true));
        }

        enumCheckType m_CheckType;


        public clsDataItemVersionInfoVersion()
            : base(m_SupportedTypeList)
        {
        }

        public clsDataItemVersionInfoVersion(string name)
            : base(name, m_SupportedTypeList)
        {
        }

        [XmlAttribute]
        public enumCheckType CheckType
        {
            get { return m_CheckType; }
            set { m_CheckType = value; }
        }

    }

    [XmlRoot(ElementName = CELEMENT_VERSIONINFO_DATE)]
    public class clsDataItemVersionInfoDate : clsDataItemVersionInfoVersion
    {
        /// <summary>
        /// Chains implicitly to the base parameterless constructor, so it gets the same REGKEY
        /// table as the version child.
        /// </summary>
        public clsDataItemVersionInfoDate()
        {
        }

        public clsDataItemVersionInfoDate(string name)
            : base(name)
        {

        }
    }
}
