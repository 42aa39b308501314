/*
 * Holds project nodes placed on a clipboard. Adding and clearing run as Begin/End pairs with
 * matching events. Reading is synchronous, through Collection or a lookup by id or by tag name.
 */
using System;
using System.Collections.ObjectModel;

namespace JALREFEN.Interfaces
{
    #region IQuaneVelClipboard
    public interface IQuaneVelClipboard: IQuaneVelDescriptor
    {
        System.IAsyncResult BeginAddProjectNode(string invokeid,
                                                JALREFEN.Interfaces.IQuaneVelProjectNode projectnode,
                                                AsyncCallback callback,
                                                object state);

        /// <summary>
        /// Returns a string, whereas EndClear returns a bool.
        /// </summary>
        string EndAddProjectNode(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionClipboardNodeArgs> AddClipboardNodeEvent;

        System.IAsyncResult BeginClear(string invokeid,
                                       AsyncCallback callback, object state);

        bool EndClear(System.IAsyncResult asyncResult);

        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> ClearEvent;

        ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelClipboardNode> Collection { get; }

        Interfaces.IQuaneVelClipboardNode  GetClipboardNode(string id);                                       
        /// <summary>
        /// Returns a collection, so several nodes may match one tag name, whereas the id lookup
        /// returns a single node.
        /// </summary>
        ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelClipboardNode> GetClipboardtNodeByTag(string tagname);
    }
    #endregion
}
