using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// Defines the methods, properties and events a PACTare UI Kernel Action object
    /// </summary>
    /// <remarks>
    /// Provides methods to execute user actions on IQuaneVelUIKernel objects
    /// </remarks>
    public interface IQuaneVelUIKernelAction
    {
        /// <summary>
        /// Add project node from clipboard to given parent node
        /// </summary>
        /// <remarks>
        /// Result can always be queried with QuaneVelEventTyp.Result
        /// </remarks>
        /// <returns>
        /// The identifier of the new created project node
        /// </returns>
        string ClipboardAddProjectNode(string invokeid, IQuaneVelProjectNode projectnode);
        /// <summary>
        /// Executes action on the selected project node with the specified user interface type
        /// </summary>
        /// <remarks>
        ///  Default action is executed on mt_wincontrol. For mt_wincontrol the control parameter can be null (note, that the
        ///  returning object is null) or an instance of an object which derives from Windows.Forms.UserControl
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        /// <param name="projectnode">a project node of the plug-in tree</param> 
        string DoProjectNodeAction(string invokeid, IQuaneVelProjectNode projectnode, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string typinfo);
        /// <summary>
        /// Executes an asynchronous action on the selected project node with the specified user interface type
        /// </summary>
        /// <param name="projectnode">
        /// a project node of the plug-in tree
        /// </param> 
        /// <param name="uityp">
        /// This parameter identifies the type of user interface to open and is used in combination with the typinfo and ctrl 
        /// parameters together which typinfo is the path of a XSL template file, and ctrl can be a user control in the case of 
        /// a Windows Formular. (see also QuaneVelEnumUserinterfaceType)
        /// </param>
        /// <param name="typinfo">
        /// If uityp is not mt_xmlreport then typinfo is not absolute path and contains for mt_wincontrol the tag name of the to be loaded DTM
        /// </param>
        /// <param name="verbose">
        /// verbose mode
        /// </param>
        /// <param name="callback">
        /// asynchronous callback
        /// </param>
        /// <param name="state">
        /// user provided state (can be null)
        /// </param>
        /// <remarks>
        ///  Default action is executed on mt_wincontrol. For mt_wincontrol the control parameter can be null (note, that the
        ///  returning object is null) or an instance of an object which derives from Windows.Forms.UserControl
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginDoProjectNodeAction(string invokeid, IQuaneVelProjectNode projectnode, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string typinfo, bool verbose, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        
        /// <remarks>
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        string EndDoProjectNodeAction(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after execution of do project action (open user interface of DTM)
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionBaseArgs> DoProjectNodeActionEvent;
        /// <summary>
        /// Exchanges the given project node
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginExchangeProjectNode(string invokeid, IQuaneVelProjectNode prjnod, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// The new project node
        /// </returns>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IQuaneVelProjectNode EndExchangeProjectNode(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after exchanging project node
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> ExchangeProjectNodeEvent;
        /// <summary>
        /// Opens a new project. A previous project is closed using the given mode
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        bool NewProject(string invokeid, string name, JALREFEN.Enumerations.QuaneVelEnumSaveMode mode);
        /// <summary>
        /// Add project node to given parent node from catalogue using given catalogue node
        /// </summary>
        /// <remarks>
        /// Result can always be queried with QuaneVelEventTyp.Result
        /// </remarks>
        /// <returns>
        ///  The identifier of the new created project node
        /// </returns>
        string ProjectAddCatalogueNode(string invokeid, IQuaneVelProjectNode parent, IQuaneVelCatalogueNode cataloguenode);
        /// <summary>
        /// Add project node to given parent node from clipboard node using given clipboard node
        /// </summary>
        /// <returns>
        /// The identifier of the new created project node
        /// </returns>
        /// <remarks>
        /// Result can always be queried with QuaneVelEventTyp.Result
        /// </remarks>
        string ProjectAddClipboardNode(string invokeid, IQuaneVelProjectNode parent, IQuaneVelClipboardNode clipboardnode);
    }
}
