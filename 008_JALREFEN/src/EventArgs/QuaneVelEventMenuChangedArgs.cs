/*
 * Event data for a menu change, naming which menu or toolbar is affected and the project node it
 * applies to; it derives from the plain event base and its constructor takes no invoke id.
 */
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventMenuChangedArgs : QuaneVelEventBaseArgs
    {
        #region Properties

        protected QuaneVelEnumMenuTyp m_MenuTyp; 
        /// <summary>
        /// May be null.
        /// </summary>
        protected IQuaneVelProjectNode m_ProjectNode;

        #endregion

        #region Constructors

        public QuaneVelEventMenuChangedArgs(QuaneVelEnumMenuTyp menutyp, IQuaneVelProjectNode projectnode)
        {
            m_MenuTyp = menutyp;
            m_ProjectNode = projectnode;
        }

        #endregion

        #region Interface

        public QuaneVelEnumMenuTyp MenuTyp { get { return m_MenuTyp; } }
        public IQuaneVelProjectNode ProjectNode { get { return m_ProjectNode; } }

        #endregion
    }
}
