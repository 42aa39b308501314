/*
 * Data file for local install items. Its static table maps only the XML element LOCALINSTALLITEM
 * to clsDataItemLocalInstallItem, and every instance shares that table for parsing, type checks
 * and saving.
 */
using System.Collections.Generic;

using SOLRIREL.UpdateManager.Classes.Data.DataItem;

namespace SOLRIREL.UpdateManager.Classes.Data.DataFile
{
    public class clsDataFileLocalInstallItem: clsDataFileBase
    {
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

        static clsDataFileLocalInstallItem()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add("LOCALINSTALLITEM", new clsSupportedType(
                typeof(clsDataItemLocalInstallItem), true, true));
        }

        public clsDataFileLocalInstallItem(clsPWUpdateManager updatemanager)
            : base(updatemanager, m_SupportedTypeList)
        {
        }
    }
}
