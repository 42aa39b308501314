/*
 * Records the outcome of a local update run. The constructor taking an exception stamps the
 * current time and keeps the exception's message, while the name-only constructor leaves both
 * unset. It declares no child types and passes null to the base.
 */
using System;
using JALREFEN.Enumerations;
using PWUtil5;
using JALREFEN.Interfaces;

namespace SOLRIREL.UpdateManager.Serializer.Classes.Data.DataItem
{
    public class clsDataItemLocalState : clsDataItemBase
    {
        private DateTime? m_LastUpdate = null;
        private string m_LastError = "";

        public clsDataItemLocalState(string name)
            : base(name, null)
        {
        }

        public clsDataItemLocalState(string name, Exception ex)
            : base(name, null)
        {
            m_LastUpdate = DateTime.Now;
            // With a null exception the time is still stamped and LastError stays empty.
            if (ex != null)
            {
                m_LastError = ex.Message;
            }
        }

        public string LastError
        {
            get { return m_LastError; }
        }

        public DateTime? LastUpdate
        {
            get { return m_LastUpdate; }
        }
    }
}
