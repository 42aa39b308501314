using System;
using System.Collections.ObjectModel;
using System.Drawing;

using JALREFEN.Classes;
using JALREFEN.EventArgs;
using JALREFEN.Enumerations;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// A single node in the project tree. It is both a descriptor and a carrier of persistent node
    /// data. Properties such as Address, Caption, ChangeState and OnlineState each have a paired
    /// change event. Handlers should re-read the property when that event fires rather than caching
    /// the value. Operations follow the Begin/End pattern, and the invokeid ties each call to its
    /// Action event. BeginGetMenu and BeginSetChildAddress take no invokeid, so their outcome can
    /// only be taken from the End method or from LastResultEvent.
    /// </summary>
    public interface IQuaneVelProjectNode : IQuaneVelDescriptor, IQuaneVelNodePersistentData
    {
        /// <summary>
        /// Assigns an object callback observer to the project node
        /// </summary>
        /// <remarks>
        /// Observers are plug-ins which need notifiying . Dependent on driver (DTM) implementation to enable this functionality. 
        /// ActionProvider: QuaneVelEventObjectChanged, QuaneVelEventObjectRead
        /// </remarks>
        IAsyncResult BeginAddObjectCallbackObserver(string invokeid, object observer, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// Observers are plug-ins which need notifiying . Dependent on driver (DTM) implementation to enable this functionality. 
        /// ActionProvider: QuaneVelEventObjectChanged, QuaneVelEventObjectRead
        /// </remarks>
        /// <returns>
        /// true, if the callback observer could be added; otherwise false
        /// </returns>
        bool EndAddObjectCallbackObserver(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after adding of observer
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> AddObjectCallbackObserverEvent;
        /// <summary>
        /// A value which represents the device address of the project node with which it is associated in the plant
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        string Address { get; }
        /// <summary>
        /// Occurs after the address changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> AddressEvent;
        /// <summary>
        /// A value which represents the display name of the project node
        /// </summary>
        string Caption { get; }
        /// <summary>
        /// Occurs after the caption changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> CaptionEvent;
        /// <summary>
        /// A value which represents the catalogue node of the project node
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IQuaneVelCatalogueNode CatalogueObject { get; }
        /// <summary>
        ///  A value indicating when the node was last changed
        /// </summary>
        DateTime ChangeDate { get; }
        /// <summary>
        ///  A value indicating change state of the project node
        /// </summary>
        JALREFEN.Enumerations.QuaneVelEnumNodeChangeState ChangeState { get; }
        /// <summary>
        /// Occurs after the change state changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> ChangeStateEvent;
        /// <summary>
        /// Returns a read-only collection of all children project nodes
        /// </summary>
        ReadOnlyCollection<IQuaneVelProjectNode> Children { get; }
        /// <summary>
        ///  A value which represents comment associated with the project node
        /// </summary>
        string Comment { get; }
        /// <summary>
        /// Occurs after the comment changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> CommentEvent;
        /// <summary>
        /// A value indicating when the project node was create
        /// </summary>
        DateTime CreationDate { get; }
        /// <summary>
        /// A value indicating type of the dataset format
        /// </summary>
        /// <remarks>Result can always be queried with QuaneVelSystemEvent</remarks>
        QuaneVelDatasetFormat DataSetFormat { get; }
        /// <summary>
        /// A value indicating device change state of the project node
        /// </summary>
        JALREFEN.Enumerations.QuaneVelEnumDeviceChangeState DeviceChangeState { get; }
        /// <summary>
        /// Occurs after the change device change state 
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> DeviceChangeStateEvent;
        /// <summary>
        /// A value indicating name of the device 
        /// </summary>
        string DeviceName { get; }
        /// <summary>
        /// Occurs after the change device name 
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> DeviceNameEvent;
        /// <summary>
        ///  Forces loading of project node 
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginForceLoad(string invokeid, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true, if project node is forced loaded; otherwise false
        /// </returns>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        bool EndForceLoad(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after forcing of loading of project node
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> ForceLoadEvent;
        /// <summary>
        /// begins an asynchronous call of GetMenu
        /// </summary>
        /// <remarks>
        /// If return value is null an error occured. The reason can be queried with the signal prjnod.LastResultEvent. 
        /// Possible causes are: PlugInNotFoundException, UnhandledException etc.
        /// </remarks>
        IAsyncResult BeginGetMenu(JALREFEN.Enumerations.QuaneVelEnumMenuTyp type, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// If return value is null an error occured. The reason can be queried with the signal prjnod.LastResultEvent. 
        /// Possible causes are: PlugInNotFoundException, UnhandledException, etc..
        /// </remarks>
        /// <returns>
        /// returns a read-only collection of menu items
        /// </returns>
        ReadOnlyCollection<QuaneVelMenuItem> EndGetMenu(IAsyncResult asyncResult);
        /// <summary>
        /// Tries to load the source object represented by the item into a collection of lockable objects
        /// </summary>
        /// <remarks>
        /// Returns the instance of an IDTMLockableCollection-Interface. 
        /// The pointer can be used to query objects and to obtain locks on these objects. (With both operations the index in the collection is required)
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// QuaneVelObjectPointerObserver for details
        /// </remarks>
        IAsyncResult BeginGetObjectPointer(string invokeid, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// the instance of an IDTMLockableCollection-Interface.
        /// </returns>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// See QuaneVelObjectPointerObserver for details
        /// </remarks>
        object EndGetObjectPointer(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after object pointer was get
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionObjectArgs> GetObjectPointerEvent;
        /// <summary>
        /// gets a printing stream of project node
        /// </summary>
        /// <param name="invokeid">
        /// unique invoke identifier. The same identifier is used with GetPrintStreamEvent to provide information related with this invoke
        /// </param>
        /// <param name="type">
        /// The type of the printing stream.<br />
        /// strings specifying a file path must be encoded in Unicode.<br />
        ///  mt_xslreport => transforms the XML report to a stream which can passed to implemention of IPrinting. <br />
        ///  mt_xmlreport => transforms the object into a XML report which is meant to be human readable.<br />
        /// </param>
        /// <param name="typinfo">
        /// typinfo is the path of a XSL template file. (e.g. when type = mt_xmlreport)
        /// </param>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginGetPrintStream(string invokeid, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType type, string typinfo, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous for printing action is finished 
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        /// <returns>
        /// returns a string representating the printing stream of the prerequiste item
        /// </returns>
        string EndGetPrintStream(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after operation has finished
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionPrintStreamArgs> GetPrintStreamEvent;
        /// <summary>
        /// A value indicating image asscociated with the project node
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with QuaneVelSystemEvent
        /// </remarks>
        Icon Icon { get; }
        /// <summary>
        /// Occurs if display icon associate with the project node changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> IconEvent;
        /// <summary>
        /// A value indicating state of the project node
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with QuaneVelSystemEvent
        /// </remarks>
        bool Loaded { get; }
        /// <summary>
        /// Occurs after the loaded state changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> LoadedEvent;
        /// <summary>
        /// Occurs after an change menu item inside the dtm happened
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> MenuChangedEvent;
        /// <summary>
        /// A value indicating online state of the project node
        /// </summary>
        JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState OnlineState { get; }
        /// <summary>
        /// Occurs after OnlineState changed. Connect and disconnect on the owning project are the
        /// operations expected to move this state. Handlers should read OnlineState again instead
        /// of assuming a direction of change.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> OnlineStateEvent;
        /// <summary>
        /// Returns a read-only collection of all parent project nodes
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with QuaneVelSystemEvent
        /// </remarks>
        ReadOnlyCollection<IQuaneVelProjectNode> Parents { get; }
        /// <summary>
        /// A value indicating project state of the project node
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with QuaneVelSystemEvent
        /// </remarks>
        JALREFEN.Enumerations.QuaneVelEnumProjectNodeState ProjectNodeState { get; }
        /// <summary>
        /// Occurs after the project state changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> ProjectNodeStateEvent;
        /// <summary>
        /// Releases lock of all source objects + resets object pointer. Unloads all source objects
        /// </summary>
        /// <remarks>
        /// the pointer returned by getobjectpointer is no longer valid
        /// </remarks>
        IAsyncResult BeginReleaseObjectPointer(string invokeid, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true, if all locks are released; otherwise false
        /// </returns>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        bool EndReleaseObjectPointer(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after release
        /// </summary>
        /// <remarks>
        /// To query the returned interface pointer call prjnod.LastResult
        /// </remarks>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> ReleaseObjectPointerEvent;
        /// <summary>
        /// Removes an binary objects callback observer from the project
        /// </summary>
        IAsyncResult BeginRemoveObjectCallbackObserver(string invokeid, object observer, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true, if the callback observer could be removed; otherwise false
        /// </returns>
        bool EndRemoveObjectCallbackObserver(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after removing of observer
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> RemoveObjectCallbackObserverEvent;
        /// <summary>
        /// Sets a reference address (e.g. connection string)
        /// </summary>
        /// <remarks>
        /// Setting the address with this method is comparable to a user actions
        /// </remarks>
        IAsyncResult BeginSetChildAddress(string childsystemtag, object addressinfo, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true, if the address could be set; otherwise false
        /// </returns>
        bool EndSetChildAddress(IAsyncResult asyncResult);
        /// <summary>
        /// Changes the tag name of the project node
        /// </summary>
        IAsyncResult BeginSetTagname(string invokeid, string tagname, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true, if the tag name could be set; otherwise false
        /// </returns>
        bool EndSetTagname(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after setting of tagname
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetTagnameEvent;
        /// <summary>
        /// Changes the sort key of the project node
        /// </summary>
        /// <remarks>
        /// Sort key can be: DisplayText, Address, Tag (DisplayText is recommended; Address can be used if address range is eg. 1-2.2.5)
        /// </remarks>
        IAsyncResult BeginSetSortKey(string invokeid, string sortkey, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true, if the sort key could be set; otherwise false
        /// </returns>
        bool EndSetSortKey(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after setting of sorkey
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetSortKeyEvent;
        /// <summary>
        /// Sets the visible of project node
        /// </summary>
        /// <remarks>
        /// if the node is not to be shown in QuaneVel, the false must be given
        /// </remarks>
        IAsyncResult BeginSetVisible(string invokeid, bool visible, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true, if the visible could be set; otherwise false
        /// </returns>
        bool EndSetVisible(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after setting of visible
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> SetVisibleEvent;
        /// <summary>
        /// A value indicating sort type of the project node
        /// </summary>
        string SortKey { get; }
        /// <summary>
        /// Occurs if the sort key changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> SortKeyEvent;
        /// <summary>
        /// A value indicating tag name of the project node
        /// </summary>
        string Tagname { get; }
        /// <summary>
        /// Occurs if the tag name changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> TagnameEvent;
        /// <summary>
        /// A value indicating type of the project node
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with QuaneVelSystemEvent
        /// </remarks>
        JALREFEN.Enumerations.QuaneVelEnumProjectNodeTyp NodeTyp { get; }
        /// <summary>
        /// A value indicating visible state of the project node
        /// </summary>
        /// <remarks>
        ///  Result can always be queried with QuaneVelSystemEvent
        /// </remarks>
        bool Visible { get; }
        /// <summary>
        /// Occurs if the visible state changed
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> VisibleEvent;
    }
}
