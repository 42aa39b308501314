/*
 * Event data for a finished action on one project node, holding the node reference while invoke
 * id, success flag and exception are passed to the base class.
 */
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionProjectNodeArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        protected IQuaneVelProjectNode m_ProjectNode;

        #endregion

        #region Constructors

        public QuaneVelEventActionProjectNodeArgs(string invokeid, bool success, System.Exception exception, IQuaneVelProjectNode projectnode)
            : base(invokeid, success, exception)
        {
            m_ProjectNode = projectnode;
        }

        #endregion

        #region Interface
        /// <summary>
        /// May be null if the caller passed null.
        /// </summary>
        public IQuaneVelProjectNode ProjectNode { get { return m_ProjectNode; } }
        #endregion
    }
}
