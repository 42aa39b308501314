/*
 * Event data for a finished message box action: the source descriptor, message, title, button and
 * icon flags and the button the user clicked, with invoke id, success and exception kept by the
 * base class.
 */
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionShowMessageBoxArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        /// <summary>
        /// Typ may combine button, icon, default-button and modality flags, because
        /// QuaneVelEnumMessageTypes values occupy separate bit ranges.
        /// </summary>
        protected QuaneVelEnumMessageTypes m_Typ;
        protected IQuaneVelDescriptor m_Source;
        /// <summary>
        /// Holds the clicked button; the parameterless constructor leaves it at ID_MSGRC_DEFAULT
        /// (0), the value meaning no box was shown.
        /// </summary>
        protected QuaneVelEnumMessageReturn m_ReturnValue;
        protected string m_Message = "";
        protected string m_Title = "";

        #endregion

        #region Constructors

        public QuaneVelEventActionShowMessageBoxArgs()
        {
        }

        public QuaneVelEventActionShowMessageBoxArgs(string invokeid, bool success, System.Exception exception, IQuaneVelDescriptor source,
                                            string message, string title, QuaneVelEnumMessageTypes typ,
                                            QuaneVelEnumMessageReturn returnvalue)
            : base(invokeid, success, exception)
        {
            m_Source = source;
            m_Message = message;
            m_Title = title;
            m_Typ = typ;
            m_ReturnValue = returnvalue;
        }

        #endregion

        #region Interface

        public string Message { get { return m_Message; } }
        public string Title { get { return m_Title; } }
        /// <summary>
        /// Flags combine by OR: ID_MSG_YESNO (0x04) | ID_MSG_QUESTION (0x20) |
        /// ID_MSG_DEFAULTBUTTON2 (0x100) gives 0x124; a value of 0 reads as OK-only, first default
        /// button and application modal at once.
        /// </summary>
        public QuaneVelEnumMessageTypes Typ { get { return m_Typ; } }
        public IQuaneVelDescriptor Source { get { return m_Source; } }
        public QuaneVelEnumMessageReturn ReturnValue { get { return m_ReturnValue; } }

        #endregion
    }
}
