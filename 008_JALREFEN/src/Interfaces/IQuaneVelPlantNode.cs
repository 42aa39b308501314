/*
 * One node of the plant tree. Read-only properties give the caption, icon, dates, linked project
 * node and position in the tree. Begin/End pairs with events change the caption, the icon, the
 * linked project node and per-descriptor persistent data. Parent and Previous place the node among
 * its siblings, matching the parent/previous arguments that IQuaneVelPlant takes when adding or
 * moving nodes.
 */
using System;
using System.Drawing;
using System.Collections.ObjectModel;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelPlantNode: JALREFEN.Interfaces.IQuaneVelDescriptor
    {
        String Caption { get; }
        Boolean Changed { get; }
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> ChangedEvent;
        DateTime ChangeDate { get; }
        ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelPlantNode> Children { get; }
        DateTime CreationDate { get; }

        /// <summary>
        /// Same signatures as IQuaneVelNodePersistentData, but declared here directly instead of
        /// inheriting that interface.
        /// </summary>
        System.IAsyncResult BeginGetPersistentData(string invokeid, JALREFEN.Interfaces.IQuaneVelDescriptor Descriptor, AsyncCallback callback, object state);
        string EndGetPersistentData(System.IAsyncResult asyncResult);
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionPersistentDataArgs> GetPersistentDataEvent;

        Icon Icon { get; }

        JALREFEN.Interfaces.IQuaneVelPlantNode Parent { get; }
        
        /// <summary>
        /// Under IQuaneVelPlant's rules this sibling shares the node's Parent, and it may be null
        /// when the node is the leading child.
        /// </summary>
        JALREFEN.Interfaces.IQuaneVelPlantNode Previous { get; }
        JALREFEN.Interfaces.IQuaneVelProjectNode ProjectNode { get; }

        System.IAsyncResult BeginSetCaption(string invokeid, String caption, AsyncCallback callback, object state);

        bool EndSetCaption(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetCaptionEvent;

        System.IAsyncResult BeginSetIcon(string invokeid, Icon icon, AsyncCallback callback, object state);

        bool EndSetIcon(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetIconEvent;

        System.IAsyncResult BeginSetPersistentData(string invokeid, JALREFEN.Interfaces.IQuaneVelDescriptor Descriptor, string data, AsyncCallback callback, object state);

        bool EndSetPersistentData(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetPersistentDataEvent;

        /// <summary>
        /// Changes the link that ProjectNode reads; the node's own Parent and Previous stay as they
        /// are.
        /// </summary>
        System.IAsyncResult BeginSetProjectNode(string invokeid, JALREFEN.Interfaces.IQuaneVelProjectNode node, AsyncCallback callback, object state);

        bool EndSetProjectNode(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetProjectNodeEvent;
    }
}
