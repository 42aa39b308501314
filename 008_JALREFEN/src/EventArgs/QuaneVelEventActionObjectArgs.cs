/*
 * Event data for a finished action that carries one untyped object reference next to the invoke
 * id, success flag and exception passed to the base class.
 */
namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionObjectArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        protected object m_Object;

        #endregion

        #region Constructors

        /// <summary>
        /// Leaves Object null.
        /// </summary>
        public QuaneVelEventActionObjectArgs()
        {
        }
        public QuaneVelEventActionObjectArgs(string invokeid, bool success, System.Exception exception,
            object objectref)
            : base(invokeid, success, exception)
        {
            m_Object = objectref;
        }

        #endregion

        #region Interface

        public object Object { get { return m_Object; } }

        #endregion
    }
}
