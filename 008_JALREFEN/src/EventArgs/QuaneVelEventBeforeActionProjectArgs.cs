/*
 * Adds a project name to the pre-action event data; the invoke id goes to the base class and the
 * save variant derives from this type.
 */
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventBeforeActionProjectArgs : QuaneVelEventBeforeActionBaseArgs
    {
        #region Properties

        protected string m_Name = "";

        #endregion

        #region Constructors

        public QuaneVelEventBeforeActionProjectArgs(string invokeid, string name)
            : base(invokeid)
        {
            m_Name = name;
        }

        #endregion

        #region Interface
        public string Name { get { return m_Name; } }
        #endregion


    }
}
