using System;
using System.Windows.Media;
using PWDC.Classes.Extensions;
using PWBaseAddin.TopologyScan.Classes;

namespace PWDC.Classes.Data
{
    /// <summary>
    /// Shows a catalogue node for selection, with or without a scan match score. The node-only
    /// constructor leaves the score at 100. The match constructor copies the score and keeps the
    /// match for the caption.
    /// </summary>
    public class clsCatalogueMatchItem
    {
        public readonly JALREFEN.Interfaces.IQuaneVelCatalogueNode CatalogueNode;
        public readonly PWBaseAddin.TopologyScan.Classes.clsCatalogueMatch CatalogueMatch;

        /// <summary>
        /// Defaults to 100. Only the match constructor overwrites it.
        /// </summary>
        public readonly Int32 MatchValue = 100;
        /// <summary>
        /// Always Supported, because no shown constructor assigns it.
        /// </summary>
        public readonly enumSupportLevel SupportLevel = enumSupportLevel.Supported;

        #region + Methods ...
        #region .  Public  .
        public clsCatalogueMatchItem(JALREFEN.Interfaces.IQuaneVelCatalogueNode catnod)
        {
            this.CatalogueNode = catnod;
        }

        /// <summary>
        /// Chains to the node constructor first, so CatalogueNode comes from the match.
        /// </summary>
        public clsCatalogueMatchItem(PWBaseAddin.TopologyScan.Classes.clsCatalogueMatch catmatch) : this(catmatch.CatalogueNode)
        {
            this.CatalogueMatch = catmatch;
            this.MatchValue = catmatch.MatchValue;
        }

        public string Caption
        {
            get
            {
                // Gives "Name (Vendor/85%)" for a match with value 85, and "Name (Vendor)" when
                // there is no match.
                string text = this.CatalogueNode.Name + " (" + this.CatalogueNode.Vendor;
                if (this.CatalogueMatch != null)
                {
                    text += "/" + this.MatchValue.ToString() + "%";
                }

                text += ")";
                return text;
            }
        }

        public ImageSource DeviceIcon
        {
            get
            {
                ImageSource src = null;
                if (this.CatalogueNode.Icon != null)
                {
                    src = this.CatalogueNode.Icon.ToImageSource();
                }

                return src;
            }
        }
        #endregion
        #endregion
    }
}
