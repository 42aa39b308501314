/*
 * Description node whose static table lets it contain FILE children, parsed as clsDataItemFile,
 * and TEXT children, parsed as clsDataItemText; every instance shares this table for parsing, type
 * checks and saving, and the node adds no attributes of its own.
 */
using System.Collections.Generic;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemDescription: clsDataItemBase
    {
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

        static clsDataItemDescription()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add("FILE", new clsSupportedType(typeof(clsDataItemFile),
                true, true));

            m_SupportedTypeList.Add("TEXT", new clsSupportedType(typeof(clsDataItemText),
                true, true));
        }

        public clsDataItemDescription(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, m_SupportedTypeList)
        {
        }
    }
}
