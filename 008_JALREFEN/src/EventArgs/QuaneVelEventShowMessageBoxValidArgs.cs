/*
 * Event data raised to check a message box request, carrying the source, message, title and type
 * flags; handlers can write the reply through MsgReturn, and the cancel base class receives the
 * invoke id.
 */
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventShowMessageBoxValidArgs : QuaneVelEventCancelBaseArgs
    {
        #region Properties

        protected QuaneVelEnumMessageTypes m_Typ;
        protected IQuaneVelDescriptor m_Source;
        protected string m_Message = "";
        protected string m_Title = "";
        /// <summary>
        /// Starts as ID_MSGRC_ABORT (3) under the parameterless constructor; the other constructor
        /// overwrites it.
        /// </summary>
        protected QuaneVelEnumMessageReturn m_MsgReturn = QuaneVelEnumMessageReturn.ID_MSGRC_ABORT;

        #endregion

        #region Constructors

        public QuaneVelEventShowMessageBoxValidArgs()
        {
        }

        public QuaneVelEventShowMessageBoxValidArgs(string invokeid, IQuaneVelDescriptor source,
            string message, string title, QuaneVelEnumMessageTypes typ,
            QuaneVelEnumMessageReturn msgreturn)
            : base(invokeid)
        {
            m_Source = source;
            m_Message = message;
            m_Title = title;
            m_Typ = typ;
            m_MsgReturn = msgreturn;
        }

        /// <summary>
        /// Drops the source reference before base disposal, so Source reads null afterwards while
        /// message, title and flags stay.
        /// </summary>
        protected override bool Dispose(bool disposing)
        {
            m_Source = null;
            return base.Dispose(disposing);
        }

        #endregion

        #region Interface

        public string Message { get { return m_Message; } }
        public string Title { get { return m_Title; } }
        public QuaneVelEnumMessageTypes Typ { get { return m_Typ; } }
        public IQuaneVelDescriptor Source { get { return m_Source; } }
        /// <summary>
        /// The only settable member.
        /// </summary>
        public QuaneVelEnumMessageReturn MsgReturn { get { return m_MsgReturn; } set { m_MsgReturn = value; } }

        #endregion
    }
}
