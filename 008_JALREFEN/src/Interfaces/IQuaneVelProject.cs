using System;
using System.Collections.ObjectModel;

using JALREFEN.EventArgs;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// Project contract whose mutating operations (add, connect, disconnect, download, upload,
    /// exchange, remove, move, sort) all follow the Begin/End asynchronous pattern. Each Begin call
    /// returns an IAsyncResult that must be passed to the matching End method, which blocks until
    /// the action is finished. The invokeid passed to a Begin method is the key that ties the call
    /// to the Action event raised afterwards, so it should be unique per call. Most outcomes are
    /// also reported through IQuaneVelDescriptor.LastResultEvent, so callers that use only the
    /// events still learn of failures. Where a ValidEvent exists, it is raised before the action
    /// and carries cancel arguments. A handler that cancels it stops the action, and the matching
    /// End method then reports false or no identifier instead of throwing.
    /// </summary>
    public interface IQuaneVelProject : IQuaneVelDescriptor
    {
        /// <summary>
        /// Add project node to given parent node from catalogue using given catalogue node
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginAddProjectNodeFromCatalogue(string invokeid, string parentid, string catalogueid, AsyncCallback callback, object state);
        /// <summary>
        /// Add project node to given parent node from catalogue using given catalogue node
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginAddProjectNodeFromCatalogue(string invokeid, string parentid, string catalogueid, bool triggersetdeviceaddress, AsyncCallback callback, object state);
        /// <summary>
        /// Same as the overload above, with the verbose flag added. The two shorter overloads do
        /// not take this flag, so callers that need verbose behaviour must use this one. The result
        /// must still be collected with EndAddProjectNodeFromCatalogue.
        /// </summary>
        IAsyncResult BeginAddProjectNodeFromCatalogue(string invokeid, string parentid, string catalogueid, bool triggersetdeviceaddress, bool verbose, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// The identifier of the new created project node
        /// </returns>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        string EndAddProjectNodeFromCatalogue(IAsyncResult asyncResult);
        /// <summary>
        /// Add project node to given parent node from clipboard node using given clipboard node
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginAddProjectNodeFromClipboard(string invokeid, string parentid, string clipboardnodeid, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        /// <returns>
        /// The identifier of the new created project node
        /// </returns>
        string EndAddProjectNodeFromClipboard(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after adding of project children was finished
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> AddProjectNodeEvent;
        /// <summary>
        /// Occurs before adding of project children is executed
        /// </summary>
        /// <remarks>
        /// For every instance of IQuaneVelProjectNodeEdition the arguments for every parent node is passed (see QuaneVelEventCancelBaseArgs)
        /// </remarks>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs> AddProjectNodeValidEvent;
        /// <summary>
        /// A value indicating whether the project is modified
        /// </summary>
        bool Changed { get; }
        /// <summary>
        /// Occurs if change state changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> ChangedEvent;
        /// <summary>
        /// Returns a read-only collection of all project nodes
        /// </summary>
        ReadOnlyCollection<IQuaneVelProjectNode> Collection { get; }
        /// <summary>
        ///  Connect nodes to corresponding devices
        /// </summary>
        /// <remarks>
        /// The device id is given through given project node
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginConnectNode(string invokeid, string id, bool childrenflag, bool verbose, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        /// <returns>
        /// true if connection could be established; otherwise false
        /// </returns>
        bool EndConnectNode(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs before connecting one node
        /// </summary>
        /// <remarks>
        /// every instance of IQuaneVelProjectNodeEdition of this project should be called
        /// </remarks>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelProjectNodeArgs> ConnectProjectNodeValidEvent;
        /// <summary>
        /// Occurs after connecting of every node in this project was executed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> ConnectNodeEvent;
        /// <summary>
        /// Cancels connection
        /// </summary>
        bool CancelConnect(IAsyncResult asyncResult);
        /// <summary>
        /// Disconnects the given node
        /// </summary>
        /// <remarks>
        /// The device id is given through given project node
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginDisconnectNode(string invokeid, string id, bool verbose, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        /// <returns>
        /// true if disconnection could be established; otherwise false
        /// </returns>
        bool EndDisconnectNode(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs before disconnecting one node
        /// </summary>
        /// <remarks>
        /// every instance of IQuaneVelProjectNodeEdition of this project should be called
        /// </remarks>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelProjectNodeArgs> DisconnectProjectNodeValidEvent;
        /// <summary>
        /// Occurs after disconnecting of every node in this project was executed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> DisconnectNodeEvent;
        /// <summary>
        ///  Cancels disconnection
        /// </summary>
        /// <returns>
        /// true if Cancel could be performed; otherwise false
        /// </returns>
        bool CancelDisconnect(IAsyncResult asyncResult);
        /// <summary>
        ///  Download whole node tree
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginDownloadNode(string invokeid, string id, bool childrenflag, bool verbose, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        /// <returns>
        /// true if Download could be established; otherwise false
        /// </returns>
        bool EndDownloadNode(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after downloading of node tree 
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> DownloadNodeEvent;
        /// <summary>
        /// Cancels download
        /// </summary>
        /// <remarks>
        /// true if Cancel could be performed; otherwise false
        /// </remarks>
        bool CancelDownload(IAsyncResult asyncResult);
        /// <summary>
        /// Exchanges a project node through configured device 
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginExchangeProjectNode(string invokeid, string id, string catalogueid, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// The identifier of the exchanged project node 
        /// </returns>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        string EndExchangeProjectNode(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs before exchanging project node
        /// </summary>
        /// <remarks>
        /// For every instance of IQuaneVelProjectNodeEdition the arguments for every parent node is passed (see QuaneVelEventCancelProjectNodeArgs)
        /// </remarks>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelProjectNodeArgs> ExchangeProjectNodeValidEvent;
        /// <summary>
        /// Occurs after exchanging project node
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> ExchangeProjectNodeEvent;
        /// <summary>
        /// Gets a project node
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IQuaneVelProjectNode GetProjectNode(string id);
        /// <summary>
        /// Gets the project nodes with the given tag name
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        ReadOnlyCollection<IQuaneVelProjectNode> GetProjectNodeByTag(string tagname);
        /// <summary>
        ///  A value of name of the project
        /// </summary>
        string Name { get; }
        /// <summary>
        /// Occurs after the name changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> NameChangeEvent;
        /// <summary>
        /// Remove project node from project and from tool
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginRemoveProjectNode(string invokeid, string id, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true, if the node is removed. false if remove operation is Canceled.
        /// </returns>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        bool EndRemoveProjectNode(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs before removing project node
        /// </summary>
        /// <remarks>
        /// For every instance of IQuaneVelProjectNodeEdition the arguments for every parent node is passed (see QuaneVelEventCancelProjectNodeArgs)
        /// </remarks>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelProjectNodeArgs> RemoveProjectNodeValidEvent;
        /// <summary>
        /// Occurs after removing project node
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> RemoveProjectNodeEvent;
        /// <summary>
        /// Triggers a project change event
        /// </summary>
        IAsyncResult BeginTriggerProjectChange(string invokeid, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        bool EndTriggerProjectChange(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after project change event
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> TriggerProjectChangeEvent;
        /// <summary>
        ///  Upload whole node tree
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginUploadNode(string invokeid, string id, bool childrenflag, bool verbose, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        /// <returns>
        /// true if Upload could be established; otherwise false
        /// </returns>
        bool EndUploadNode(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after uploading of node tree 
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> UploadNodeEvent;
        /// <summary>
        /// Cancels upload
        /// </summary>
        /// <remarks>
        /// true if Cancel could be performed; otherwise false
        /// </remarks>
        bool CancelUpload(IAsyncResult asyncResult);
        /// <summary>
        /// Move project node with new parent node
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginMoveProjectNode(string invokeid, string id, string newparentid, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        /// <returns>
        /// true if move operation could be established; otherwise false
        /// </returns>
        bool EndMoveProjectNode(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs before move project node
        /// </summary>
        /// <remarks>
        /// For every instance of IQuaneVelProjectNodeEdition the arguments for every parent node is passed (see QuaneVelEventCancelProjectNodeArgs)
        /// </remarks>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelProjectNodeArgs> MoveProjectNodeValidEvent;
        /// <summary>
        /// Occurs after moving project node
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionMoveProjectNodeArgs> MoveProjectNodeEvent;
        /// <summary>
        /// Sorts a project node (Sorting depends on the setting of sortkey)
        /// </summary>
        IAsyncResult BeginSortProjectNodes(string invokeid, string id, bool sortascending, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        /// <returns>
        /// true if operation could be established; otherwise false
        /// </returns>
        bool EndSortProjectNodes(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after sorting of project node
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> SortProjectNodesEvent;
        /// <summary>
        /// Returns a read-only collection of all sorted project nodes
        /// </summary>
        ReadOnlyCollection<IQuaneVelProjectNode> SortedCollection { get; }
    }
}
