/*
 * Event data for a finished project action, holding the project name; invoke id, success and
 * exception go to the base class, and the save variant derives from it.
 */
namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionProjectArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        protected string m_Name = "";

        #endregion

        #region Constructors

        public QuaneVelEventActionProjectArgs(string invokeid, bool success, System.Exception exception, string name) : 
            base(invokeid, success, exception)
        {
            m_Name = name;
        }

        #endregion

        #region Interface

        public string Name { get { return m_Name; } }

        #endregion
    }
}
