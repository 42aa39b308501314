/*
 * Event data for a finished request to show a progress window, holding the source descriptor, the
 * title and the id of the window, with invoke id, success and exception kept by the base class.
 */
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionShowProgressWindowArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        /// <summary>
        /// Unlike WindowId this starts null, so the parameterless constructor leaves Title null but
        /// WindowId empty.
        /// </summary>
        protected string m_Title;
        protected IQuaneVelDescriptor m_Source;
        protected string m_WindowId = "";

        #endregion

        #region Constructors

        public QuaneVelEventActionShowProgressWindowArgs()
        {
        }

        public QuaneVelEventActionShowProgressWindowArgs(string invokeid, bool success, System.Exception exception,
                                                 IQuaneVelDescriptor source, string title, string windowid)
            : base(invokeid, success, exception)
        {
            m_Title = title;
            m_Source = source;
            m_WindowId = windowid;
        }

        #endregion

        #region Interface

        public string Title { get { return m_Title; } }
        public IQuaneVelDescriptor Source { get { return m_Source; } }
        public string WindowId { get { return m_WindowId; } }

        #endregion
    }
}
