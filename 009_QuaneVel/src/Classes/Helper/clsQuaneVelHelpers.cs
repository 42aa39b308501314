/*
 * Orders WPF menu items alphabetically by header text, and defines a simple tree node that pairs a
 * menu item with its child nodes so nested menus can be assembled before display.
 */
using System.Collections.Generic;
using QuaneVel.Modules;
using JALREFEN.Classes;
using JALREFEN.Interfaces;
using PWUtil5;

namespace QuaneVel.Classes.Helper
{
    public class clsMenuItemSorter : IComparer<System.Windows.Controls.MenuItem>
    {
        public int Compare(System.Windows.Controls.MenuItem menuitem1, System.Windows.Controls.MenuItem menuitem2)
        {
            // Compares the headers' ToString text with culture-sensitive ordering; a null Header
            // throws here.
            return string.Compare(menuitem1.Header.ToString(), menuitem2.Header.ToString());
        }
    }

    internal class clsPWMenuItem
    {
        public clsPWMenuItem(QuaneVelMenuItem menuitem)
        {
            this.MenuItem = menuitem;
            this.Items = new List<clsPWMenuItem>();
        }
        #region Properties
        public QuaneVelMenuItem MenuItem
        {
            get;
            private set;
        }

        public List<clsPWMenuItem> Items
        {
            get;
            private set;
        }
        #endregion
    }
}
