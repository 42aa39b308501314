/*
 * Event data for a finished action that refers to one plant node, passing invoke id, success flag
 * and exception to the base class.
 */
using JALREFEN.Interfaces;

namespace JALREFEN.EventArgs
{
    public class QuaneVelEventActionPlantNodeArgs : QuaneVelEventActionBaseArgs
    {
        #region Properties

        protected IQuaneVelPlantNode m_PlantNode;

        #endregion

        #region Constructors

        public QuaneVelEventActionPlantNodeArgs(string invokeid, bool success, System.Exception exception, IQuaneVelPlantNode plantnode)
            : base(invokeid, success, exception)
        {
            m_PlantNode = plantnode;
        }

        #endregion

        #region Interface
        /// <summary>
        /// Returns the node as given, which may be null.
        /// </summary>
        public IQuaneVelPlantNode PlantNode { get { return m_PlantNode; } }
        #endregion
    }
}
