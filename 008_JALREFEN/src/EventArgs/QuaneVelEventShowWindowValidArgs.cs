/*
 * Event data raised to check a request to open a window, carrying the source descriptor, frame
 * type and extra type information, with the invoke id passed to the cancel base class.
 */
using QuaneVel;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventShowWindowValidArgs : QuaneVelEventCancelBaseArgs
    {
        #region Properties

        protected QuaneVelEnumUserinterfaceType m_UiTyp;
        protected IQuaneVelDescriptor m_Source;
        protected string m_TypInfo = "";

        #endregion

        #region Constructors

        public QuaneVelEventShowWindowValidArgs()
        {
        }

        public QuaneVelEventShowWindowValidArgs(string invokeid, IQuaneVelDescriptor source, 
                                                 QuaneVelEnumUserinterfaceType uityp, string typinfo)
            : base(invokeid)
        {
            m_UiTyp = uityp;
            m_TypInfo = typinfo;
            m_Source = source;
        }

        /// <summary>
        /// Clears the source and the type information before base disposal, so TypInfo reads null
        /// afterwards rather than its empty default; UiTyp is kept.
        /// </summary>
        protected override bool Dispose(bool disposing)
        {
            m_Source = null;
            m_TypInfo = null;
            return base.Dispose(disposing);
        }

        #endregion

        #region Interface

        public QuaneVelEnumUserinterfaceType UiTyp { get { return m_UiTyp; } }
        public string TypInfo { get { return m_TypInfo; } }
        public IQuaneVelDescriptor Source { get { return m_Source; } }

        #endregion
    }
}
