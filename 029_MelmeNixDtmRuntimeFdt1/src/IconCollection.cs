using System;
using System.Drawing;
using System.Xml;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Small collection class to simplify icon fetching and management
    /// </summary>
    internal class IconCollection
    {
        #region members
        /// <summary>
        /// Every slot starts empty, so the indexer never returns null for a state that has no icon.
        /// </summary>
        private string _availableIcon;
        private string _requiredIcon;
        private string _selectedIcon = string.Empty;
        #endregion

        #region constructor
        /// <summary>
        /// Default constructor; parase device and dtm icon xmls, and loads 
        /// </summary>
        /// <param name="dtmCategory">DTM ctaegory</param>
        /// <param name="iconXml">
        /// when device table: device dtm Icon xml, device Icons Xml otherwise
        /// </param>
        public IconCollection(Fdt.Dtm.DtmCategory dtmCategory, string iconXml)
        {
            //prevent nulls from comming in as defaults
            _availableIcon = string.Empty;
            _requiredIcon = string.Empty;
            _selectedIcon = string.Empty;
   
            //parase and load icons into member variables
            ParseAndLoadIconList(dtmCategory, iconXml);
        }
        #endregion

        #region public properties
        /// <summary>
        /// Indexer accessor
        /// </summary>
        public string this[DTMDeviceState index]
        {
            //only getter available
            get
            {
                // Any state not matched here returns an empty string, which GetIcon then passes to
                // Utility.CreateIcon.
                switch (index)
                {
                    case DTMDeviceState.Available:
                        return _availableIcon;
                    case DTMDeviceState.Required:
                        return _requiredIcon;
                    case DTMDeviceState.Selected:
                        return _selectedIcon;
                    default:
                        return string.Empty;
                }
            }
        }
        #endregion

        #region public methods
        /// <summary>
        /// returns an Icon object for the asked dtm device state
        /// </summary>
        /// <param name="state">
        /// Dtm Device State ( Available , Required, Selected )
        /// </param>
        /// <returns>
        /// Icon obj. null if path was invalid
        /// </returns>
        public Icon GetIcon(DTMDeviceState state)
        {
            return Utility.CreateIcon(this[state]);
        }
        #endregion

        #region private methods
        
        /// <summary>
        /// Fetches the xml string values to path strings
        /// </summary>
        /// <param name="dtmCategory">Dtm Category</param>
        /// <param name="iconXml">xml describing path count and values for different icons</param>
        private void ParseAndLoadIconList (Fdt.Dtm.DtmCategory dtmCategory, string iconXml)
        {
            //check wether icon xml is valide
            bool device = dtmCategory == Fdt.Dtm.DtmCategory.DeviceTable;
            var iconXmldoc = new XmlDocument();
            var nameSpaceManager = new XmlNamespaceManager(iconXmldoc.NameTable);

            // Device XML and DTM XML use different default namespaces, and device icons also put
            // src in the icon-path namespace, as the source lookup below shows.
            iconXmldoc.LoadXml(iconXml);
            string nameSpace = (device) ? iconXmldoc.DocumentElement.NamespaceURI : UriValidation.Fdt10Dtm;
            nameSpaceManager.AddNamespace("fdt",nameSpace);

            //Format - Device:    DTM:
            string xpath = (device) ? "fdt:Device/fdt:Icons/fdt:Icon" : "fdt:DTM/fdt:Icons/fdt:Icon";

            var iconNl = iconXmldoc.SelectNodes(xpath, nameSpaceManager);
            
            //no nodes contained, keep string empty
            if ((iconNl==null)||(iconNl.Count== 0))
            {
                return;
            }

            //parase the icon xml else
            foreach (XmlNode i in iconNl)
            {
                var attributes = i.Attributes;
                // Attribute lookup is case-sensitive; an Icon without a Type attribute is treated
                // as the Available icon.
                XmlAttribute type = attributes[("Type")];
                
                //source URI ( URI vs URl)
                string source = (device) ? attributes["src", UriValidation.Fdt1iconPath].Value : attributes["src"].Value;

                //Url / URI handling. Relative / Absolute path
                source = PathService.GetLocalPathFromUri(source);

                //store in member variables
                if (type == null)
                {
                    // When several icons share a type, the last one in document order wins.
                    _availableIcon = source;
                    continue;
                }

                // Type values other than the three listed are ignored without error.
                switch (type.Value)
                {
                    case "Available":
                        _availableIcon = source;
                        break;
                    case "Required":
                        _requiredIcon = source;
                        break;
                    case "Selected":
                        _selectedIcon = source;
                        break;
                }
            }
        }
       #endregion
    }
}
