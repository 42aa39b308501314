/*
 * Exposes the device catalogue as a read-only list of catalogue nodes, and inherits per-descriptor
 * persistent data.
 */
using System.Collections.ObjectModel;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelCatalogue : JALREFEN.Interfaces.IQuaneVelNodePersistentData
    {
        #region Interface

        System.Collections.ObjectModel.ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelCatalogueNode> Collection { get; }

        #endregion
    }
}
