/*
 * Base for event data raised before an action, keeping only the invoke id; unlike the action args
 * it has no success flag or exception.
 */
using JALREFEN.Enumerations;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventBeforeActionBaseArgs : QuaneVelEventBaseArgs
    {
        #region Properties
        /// <summary>
        /// Stays empty under the parameterless constructor.
        /// </summary>
        protected string m_InvokeId = "";
        #endregion

        #region Constructors
        public QuaneVelEventBeforeActionBaseArgs()
        {
        }

        public QuaneVelEventBeforeActionBaseArgs(string invokeid)
        {
            m_InvokeId = invokeid;
        }
        #endregion

        #region Interface
        public string InvokeId { get { return m_InvokeId; } }
        #endregion
    }
}
