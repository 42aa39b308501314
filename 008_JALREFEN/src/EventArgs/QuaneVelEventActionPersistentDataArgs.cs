/*
 * Event data for a finished action carrying persistent data as a string; invoke id, success and
 * exception go to the base class.
 */
namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionPersistentDataArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        /// <summary>
        /// The constructor overwrites this, so a null passed in replaces the empty default.
        /// </summary>
        protected string m_PersistentData = "";

        #endregion

        #region Constructors

        public QuaneVelEventActionPersistentDataArgs(string invokeid, bool success, System.Exception exception, string persistentdata)
            : base(invokeid, success, exception)
        {
            m_PersistentData = persistentdata;
        }

        #endregion

        #region Interface
        public string PersistentData { get { return m_PersistentData; } }
        #endregion
    }
}
