using System.Collections.Generic;
using PWUtil5;
using JALREFEN.Enumerations;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    /// <summary>
    /// Locates a locally installed version through a registry key child.
    /// </summary>
    public class clsDataItemVersionInfoVersion : clsDataItemBase
    {

        static Dictionary<string, clsSupportedType> m_SupportedTypeList;
        static clsDataItemVersionInfoVersion()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add(CELEMENT_REGKEY, new clsSupportedType(typeof(clsDataItemRegKey), true, true));
        }

        enumCheckType m_CheckType;


        public clsDataItemVersionInfoVersion(string name)
            : base(name, m_SupportedTypeList)
        {
        }

        public enumCheckType CheckType
        {
            get { return m_CheckType; }
        }

    }

    /// <summary>
    /// Same shape as the version info; a separate type so it can be registered under its own
    /// element name.
    /// </summary>
    public class clsDataItemVersionInfoDate : clsDataItemVersionInfoVersion
    {
        public clsDataItemVersionInfoDate(string name)
            : base(name)
        {

        }
    }
}
