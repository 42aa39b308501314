/*
 * Event data for a finished request to open a window: the source descriptor, the frame type, extra
 * type information and the window id, with invoke id, success and exception kept by the base
 * class.
 */
using QuaneVel;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionShowWindowArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        /// <summary>
        /// The parameterless constructor leaves this at PW_FRM_USERDEFINED, the enum's zero value,
        /// and TypInfo and WindowId empty.
        /// </summary>
        protected QuaneVelEnumUserinterfaceType m_UiTyp;
        protected IQuaneVelDescriptor m_Source;
        protected string m_TypInfo = "";
        protected string m_WindowId = "";

        #endregion

        #region Constructors

        public QuaneVelEventActionShowWindowArgs()
        {
        }

        /// <summary>
        /// Null strings passed here replace the empty defaults.
        /// </summary>
        public QuaneVelEventActionShowWindowArgs(string invokeid, bool success, System.Exception exception,
                                                 IQuaneVelDescriptor source, QuaneVelEnumUserinterfaceType uityp,
                                                 string typinfo, string windowid)
            : base(invokeid, success, exception)
        {
            m_UiTyp = uityp;
            m_TypInfo = typinfo;
            m_Source = source;
            m_WindowId = windowid;
        }

        #endregion

        #region Interface

        public QuaneVelEnumUserinterfaceType UiTyp { get { return m_UiTyp; } }
        public string TypInfo { get { return m_TypInfo; } }
        public IQuaneVelDescriptor Source { get { return m_Source; } }
        public string WindowId { get { return m_WindowId; } }

        #endregion
    }
}
