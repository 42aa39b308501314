/*
 * Event data raised to check a progress window request, carrying the source descriptor and title,
 * with the invoke id passed to the cancel base class.
 */
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventShowProgressWindowValidArgs : QuaneVelEventCancelBaseArgs
    {
        #region Properties

        protected string m_Title;
        protected IQuaneVelDescriptor m_Source;

        #endregion

        #region Constructors

        public QuaneVelEventShowProgressWindowValidArgs()
        {
        }

        public QuaneVelEventShowProgressWindowValidArgs(string invokeid, IQuaneVelDescriptor source, string title) : base(invokeid)
        {
            m_Title = title;
            m_Source = source;
        }

        /// <summary>
        /// Clears the source reference before base disposal, so Source reads null afterwards; Title
        /// is kept.
        /// </summary>
        protected override bool Dispose(bool disposing)
        {
            m_Source = null;
            return base.Dispose(disposing);
        }

        #endregion

        #region Interface

        public string Title { get { return m_Title; } }
        public IQuaneVelDescriptor Source { get { return m_Source; } }

        #endregion
    }
}
