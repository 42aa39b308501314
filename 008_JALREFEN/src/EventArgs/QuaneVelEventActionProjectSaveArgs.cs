/*
 * Extends the project action data with a safe-copy flag, so a handler receives the name, the flag
 * and the base invoke id, success and exception.
 */
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionProjectSaveArgs : QuaneVelEventActionProjectArgs
    {
        #region Properties

        protected bool m_Safecopy;

        #endregion

        #region Constructors

        /// <summary>
        /// The name goes up to the project args.
        /// </summary>
        public QuaneVelEventActionProjectSaveArgs(string invokeid, bool success, System.Exception exception, string name, bool safecopy)
            : base(invokeid, success, exception, name)
        {
            m_Safecopy = safecopy;
        }

        #endregion

        #region Interface
        public bool Safecopy { get { return m_Safecopy; } }
        #endregion


    }
}
