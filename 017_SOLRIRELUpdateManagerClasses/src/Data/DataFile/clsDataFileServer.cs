/*
 * Data file listing servers. Its static table maps the XML element SERVER to clsDataItemServer and
 * LOCALSTATE to clsDataItemLocalState, so each server entry can also carry the result of its last
 * download, and all instances share this table.
 */
using System.Collections.Generic;

using PWUtil5;

using SOLRIREL.UpdateManager.Classes.Data.DataItem;
using SOLRIREL.UpdateManager.Classes.General;

namespace SOLRIREL.UpdateManager.Classes.Data.DataFile
{
    public class clsDataFileServer: clsDataFileBase
    {
        private static Dictionary<string, clsSupportedType> m_SupportedTypeList;

        static clsDataFileServer()
        {
            m_SupportedTypeList = new Dictionary<string, clsSupportedType>();
            m_SupportedTypeList.Add("LOCALSTATE", new clsSupportedType(
                typeof(clsDataItemLocalState), false, true));
            m_SupportedTypeList.Add("SERVER", new clsSupportedType(
                typeof(clsDataItemServer), true, true));

        }

        public clsDataFileServer(clsPWUpdateManager updatemanager)
            : base(updatemanager, m_SupportedTypeList)
        {
        }

    }
}
