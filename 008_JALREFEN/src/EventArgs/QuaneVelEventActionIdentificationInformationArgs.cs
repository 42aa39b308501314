/*
 * Event data for a finished action that passes on identification information as an untyped object,
 * alongside the invoke id, success flag and exception handed to the base class.
 */
namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionIdentificationInformationArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        protected object m_IdentificationInformation;

        #endregion

        #region Constructors

        public QuaneVelEventActionIdentificationInformationArgs(string invokeid, bool success, System.Exception exception, object identificationinformation)
            : base(invokeid, success, exception)
        {
            m_IdentificationInformation = identificationinformation;
        }

        #endregion

        #region Interface
        /// <summary>
        /// Callers must cast the object themselves.
        /// </summary>
        public object IdentificationInformation { get { return m_IdentificationInformation; } }
        #endregion
    }
}
