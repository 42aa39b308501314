/*
 * Event data for a finished request that starts asynchronous actions, holding a title and the
 * read-only list of action providers; invoke id, success and exception go to the base class.
 */
using System.Collections.ObjectModel;
using QuaneVel;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionStartAsyncActionArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        /// <summary>
        /// Null under the parameterless constructor; the wrapper blocks adding or removing through
        /// it but reflects changes made to the list it wraps.
        /// </summary>
        protected ReadOnlyCollection<IQuaneVelAsyncActionProvider> m_ActionCol;
        protected string m_Title = "";

        #endregion

        #region Constructors

        public QuaneVelEventActionStartAsyncActionArgs()
        {
        }

        public QuaneVelEventActionStartAsyncActionArgs(string invokeid, bool success, System.Exception exception,
            string title, ReadOnlyCollection<IQuaneVelAsyncActionProvider> actioncol)
            : base(invokeid, success, exception)
        {
            m_Title = title;
            m_ActionCol = actioncol;
        }

        #endregion
 
        #region Interface

        public string Title { get { return m_Title; } }
        public ReadOnlyCollection<IQuaneVelAsyncActionProvider> ActionCol { get { return m_ActionCol; } }

        #endregion
   }
}
