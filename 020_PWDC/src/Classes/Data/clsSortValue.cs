/*
 * Groups communication catalogue entries under one caption, such as a sort category. The list
 * starts empty and is filled by callers.
 */
using System.Collections.Generic;
using PWUtil5.Language;
using System.Windows.Forms;

namespace PWDC.Classes.Data
{
    public class clsSortValue
    {
        private List<clsCatalogueItemCommunication> m_CatalogueList;
        private string m_Caption = "";

        #region + Methods ...

        #region .  Public  .
        public clsSortValue(string caption)
        {
            this.m_Caption = caption;
            this.m_CatalogueList = new List<clsCatalogueItemCommunication>();
        }

        public string Caption
        {
            get
            {
                return this.m_Caption;
            }
        }

        public List<clsCatalogueItemCommunication> CatalogueList
        {
            get
            {
                // Returns the same list instance every time, so callers add entries to it
                // directly.
                return this.m_CatalogueList;
            }
        }
        #endregion

        #endregion
    }
}
