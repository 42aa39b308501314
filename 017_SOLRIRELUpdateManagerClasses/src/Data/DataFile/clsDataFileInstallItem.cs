/*
 * Data file for install items. Its static table maps only the XML element INSTALLITEM to
 * clsDataItemInstallItem, and every instance shares that table for parsing, type checks and
 * saving.
 */
using System.Collections.Generic;

using SOLRIREL.UpdateManager.Classes.Data.DataItem;

namespace SOLRIREL.UpdateManager.Classes.Data.DataFile
{
    public class clsDataFileInstallItem : clsDataFileBase
    {
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

        static clsDataFileInstallItem()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add("INSTALLITEM", new clsSupportedType(
                typeof(clsDataItemInstallItem), true, true));
        }

        public clsDataFileInstallItem(clsPWUpdateManager updatemanager)
            : base(updatemanager, m_SupportedTypeList)
        {
        }
    }
}
