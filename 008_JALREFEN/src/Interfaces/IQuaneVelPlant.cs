using System;
using System.Drawing;
using System.Collections.ObjectModel;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// plant object is like a database  .BeginXXX shortcut related to plant
    /// </summary>
    public interface IQuaneVelPlant: JALREFEN.Interfaces.IQuaneVelDescriptor
    {
        #region Interface

        /// <summary>
        /// adding a plant node to tree structure has some restrictions
        ///    only type project node allowed if parent is the root node
        ///    structured nodes may only contains children of structured node or project node
        ///    adding a child which does not have a parent is invalid
        ///    parents with previous not null, requires the previous parent to has the same grand parent
        ///    newparent and newprevious cant be both null, and although newparent and newprevious only been used to place the child. or newpprevious may be null to add leading child of parent.
        ///      newprevious.Parent == newparent must be true always.
        ///    
        /// </summary>
        System.IAsyncResult BeginAddPlantNode(String invokeid, 
        											JALREFEN.Interfaces.IQuaneVelPlantNode parent, 
        											JALREFEN.Interfaces.IQuaneVelPlantNode previous,
        											String caption,
        											Icon icon,        											
        											JALREFEN.Interfaces.IQuaneVelProjectNode projnode,
        											AsyncCallback callback, 
        											object state);

        /// <summary>
        /// Returns the new node, placed after previous or first under parent.
        /// </summary>
        JALREFEN.Interfaces.IQuaneVelPlantNode EndAddPlantNode(System.IAsyncResult asyncResult);

        /// <summary>
        /// Handlers can reject an addition before it happens.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventAddPlantNodeValidArgs> AddPlantNodeValidEvent;

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionPlantNodeArgs> AddPlantNodeEvent;

        Boolean Changed { get; }

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> ChangedEvent;

        ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelPlantNode> Collection { get; }

        JALREFEN.Interfaces.IQuaneVelPlantNode GetPlantNode(String id);

        /// <summary>
        /// Follows the same placement rules as BeginAddPlantNode: newprevious.Parent must equal
        /// newparent, and a null newprevious puts the node first.
        /// </summary>
        System.IAsyncResult BeginMovePlantNode(String invokeid, 
        											JALREFEN.Interfaces.IQuaneVelPlantNode newparent, 
        											JALREFEN.Interfaces.IQuaneVelPlantNode newprevious, 
        											JALREFEN.Interfaces.IQuaneVelPlantNode node, 
        											AsyncCallback callback, 
        											object state);

        bool EndMovePlantNode(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionPlantNodeArgs> MovePlantNodeEvent;

        System.IAsyncResult BeginRemovePlantNode(String invokeid, 
        											JALREFEN.Interfaces.IQuaneVelPlantNode node, 
        											AsyncCallback callback, 
        											object state);

        bool EndRemovePlantNode(System.IAsyncResult asyncResult);

        /// <summary>
        /// Handlers can veto removal of the node.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventRemovePlantNodeValidArgs> RemovePlantNodeValidEvent;

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionPlantNodeArgs> RemovePlantNodeEvent;
        #endregion
    }
}
