/*
 * Holds a file entry whose only own data is the Address attribute, loaded from and saved back to
 * its XML element.
 */
using System.Xml;
using JALREFEN.Enumerations;


namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemFile : clsDataItemBase
    {
        #region Constructors
        public clsDataItemFile(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, null)
        {
        }
        #endregion Constructors

        #region Methodes
        protected override void DoLoadData(XmlElement element)
        {
            // An element without an Address attribute yields an empty string.
            m_Address = GetAttributeValue(element, "Address", "");
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);
            // Base attributes are written first, then Address.
            WriteAttributeValue(wrt, "Address", m_Address);
        }
        #endregion Methodes

        #region Properties
        public string Address
        {
            get { return m_Address; }
        }
        #endregion Properties

        #region Fields
        private string m_Address = "";
        #endregion Fields
    }
}
