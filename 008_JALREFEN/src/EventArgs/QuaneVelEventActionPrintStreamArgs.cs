/*
 * Event data for a finished action that carries print output as a string; invoke id, success and
 * exception go to the base class.
 */
namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionPrintStreamArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        /// <summary>
        /// Replaced by whatever the constructor receives, null included.
        /// </summary>
        protected string m_PrintStream = "";

        #endregion

        #region Constructors

        public QuaneVelEventActionPrintStreamArgs(string invokeid, bool success, System.Exception exception, string printstream)
            : base(invokeid, success, exception)
        {
            m_PrintStream = printstream;
        }

        #endregion

        #region Interface
        public string PrintStream { get { return m_PrintStream; } }
        #endregion
    }
}
