/*
 * Holds one component entry whose only own data is an update-info type, read from and written to
 * the Type attribute of its XML element.
 */
using System;
using System.Xml;
using JALREFEN.Enumerations;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemComponent : clsDataItemBase
    {
        #region Constants
        private const string CTYPE = "Type";
        #endregion Constants

        #region Constructors
        public clsDataItemComponent(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, null)
        {
        }
        #endregion Constructors

        #region Methodes
        protected override void DoLoadData(XmlElement element)
        {
            // When the element has no Type attribute, the enum's default value is used.
            m_Type = GetAttributeValue(element, CTYPE, default(QuaneVelEnumUpdateInfoType));
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);
            // Written as the enum member name produced by ToString.
            WriteAttributeValue(wrt, CTYPE, m_Type.ToString());
        }
        #endregion Methodes

        #region Properties
        public QuaneVelEnumUpdateInfoType Type
        {
            get { return m_Type; }
        }
        #endregion Properties

        #region Fields
        private QuaneVelEnumUpdateInfoType m_Type;
        #endregion Fields
    }
}
