/*
 * Serializes as the TEXT element, with its content held as the element's inner text rather than an
 * attribute; the named constructor passes null as its child type table.
 */
using SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem;
using System.Xml.Serialization;
using System.Xml;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    [XmlRoot(ElementName = CELEMENT_TEXT)]
    public class clsDataItemText : clsDataItemBase
    {
        /// <summary>
        /// Starts empty rather than null, so unset text reads as an empty string.
        /// </summary>
        string m_Text = "";

        public clsDataItemText()
            : base()
        {
        }

        public clsDataItemText(string name)
            : base(name, null)
        {
        }

        /// <summary>
        /// Gets or sets the text
        /// </summary>
        [XmlText]
        public string Text
        {
            get { return m_Text; }
            set { m_Text = value; }
        }
    }
}
