/*
 * Records the outcome of the last update attempt as a time and an error message, kept in the
 * LastUpdate and LastError attributes of its XML element.
 */
using System;
using System.Xml;
using JALREFEN.Enumerations;

namespace SOLRIREL.UpdateManager.Classes.Data.DataItem
{
    public class clsDataItemLocalState : clsDataItemBase
    {
        #region Constructors
        public clsDataItemLocalState(clsPWUpdateManager updatemanager, string name)
            : base(updatemanager, name, null)
        {
        }
        /// <summary>
        /// Stamps the current time. A null exception leaves LastError empty; otherwise the
        /// exception's message is kept.
        /// </summary>
        public clsDataItemLocalState(clsPWUpdateManager updatemanager, string name, Exception ex)
            : base(updatemanager, name, null)
        {
            m_LastUpdate = DateTime.Now;
            if (ex != null)
                m_LastError = ex.Message;
        }
        #endregion Constructors

        #region Methodes
        protected override void DoLoadData(XmlElement element)
        {
            // An absent LastError gives an empty string and an absent LastUpdate gives null, the
            // same values a freshly constructed item has.
            m_LastError = GetAttributeValue(element, "LastError", "");
            m_LastUpdate = GetAttributeValue(element, "LastUpdate", (DateTime?)null);
        }
        protected override void WriteAttributes(XmlTextWriter wrt)
        {
            base.WriteAttributes(wrt);

            WriteAttributeValue(wrt, "LastError", m_LastError);
            WriteAttributeValue(wrt, "LastUpdate", m_LastUpdate);
        }
        #endregion Methodes

        #region Properties
        public string LastError
        {
            get { return m_LastError; }
        }
        public DateTime? LastUpdate
        {
            get { return m_LastUpdate; }
        }
        #endregion Properties

        #region Fields
        private DateTime? m_LastUpdate = null;
        private string m_LastError = "";
        #endregion Fields
    }
}
