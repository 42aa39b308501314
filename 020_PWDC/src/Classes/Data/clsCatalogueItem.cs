/*
 * Pairs a catalogue node with its stored data-file entry and exposes the node's name and icon for
 * display. Both references are fixed when the object is built.
 */
using System.Windows.Media;
using System.Drawing;
using PWDC.Classes.Extensions;

namespace PWDC.Classes.Data
{
    public class clsCatalogueItem
    {

        public readonly JALREFEN.Interfaces.IQuaneVelCatalogueNode CatalogueNode;
        public readonly Data.DataFile.clsDataFileCatalogueItem PWDCInfo;

        #region + Methods ...
        #region .  Public  .
        public clsCatalogueItem(JALREFEN.Interfaces.IQuaneVelCatalogueNode catnod, DataFile.clsDataFileCatalogueItem pwdcinfo)
        {
            this.CatalogueNode = catnod;

            this.PWDCInfo = pwdcinfo;
        }

        public string Caption
        {
            get
            {
                return this.CatalogueNode.Name;
            }
        }

        /// <summary>
        /// Converts the node's icon on every read through the ToImageSource extension. Returns null
        /// when the node has no icon, so views must allow an empty image.
        /// </summary>
        public ImageSource DeviceIcon
        {
            get
            {
                ImageSource src = null;
                if (this.CatalogueNode.Icon != null)
                    src = this.CatalogueNode.Icon.ToImageSource();
                return src;
            }
        }

        #endregion
        #endregion
    }
}
