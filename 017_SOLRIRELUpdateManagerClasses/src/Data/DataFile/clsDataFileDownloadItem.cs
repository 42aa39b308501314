/*
 * Data file for download items. Its static table maps the XML element DOWNLOADITEM to
 * clsDataItemDownloadItem and LOCALSTATE to clsDataItemLocalState, and every instance shares that
 * table for parsing, type checks and saving.
 */
using System.Collections.Generic;

using SOLRIREL.UpdateManager.Classes.Data.DataItem;

namespace SOLRIREL.UpdateManager.Classes.Data.DataFile
{
    public class clsDataFileDownloadItem : clsDataFileBase
    {
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

        static clsDataFileDownloadItem()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();

            m_SupportedTypeList.Add("LOCALSTATE", new clsSupportedType(
                typeof(clsDataItemLocalState), false, true));
            m_SupportedTypeList.Add("DOWNLOADITEM", new clsSupportedType(
                typeof(clsDataItemDownloadItem), true, true));
        }

        public clsDataFileDownloadItem(clsPWUpdateManager updatemanager)
            : base(updatemanager, m_SupportedTypeList)
        {
        }
    }
}
