/*
 * Adds a safe-copy flag to the pre-action project data, passing invoke id and name down the chain
 * to the base classes, in the same shape as the action save args.
 */
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventBeforeActionProjectSaveArgs : QuaneVelEventBeforeActionProjectArgs
    {
        #region Properties

        protected bool m_Safecopy;

        #endregion

        #region Constructors

        public QuaneVelEventBeforeActionProjectSaveArgs(string invokeid, string name, bool safecopy)
            : base(invokeid, name)
        {
            m_Safecopy = safecopy;
        }

        #endregion

        #region Interface
        public bool Safecopy { get { return m_Safecopy; } }
        #endregion


    }
}
