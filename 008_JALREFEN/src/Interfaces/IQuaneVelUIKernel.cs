using System;
using System.Collections.ObjectModel;

using JALREFEN.Classes;
using JALREFEN.EventArgs;
using JALREFEN.Enumerations;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// Defines the methods, properties and events of a QuaneVel UI Kernel object
    /// </summary>
    /// <remarks>
    /// UI Kernel is specialized IDescriptor object
    /// </remarks>
    public interface IQuaneVelUIKernel : IQuaneVelDescriptor
    {
        /// <summary>
        /// Provides methods to execute user action
        /// </summary>
        IQuaneVelUIKernelAction Action { get; }
        /// <summary>
        /// Returns a read-only collection of all add-in kernels
        /// </summary>
        ReadOnlyCollection<IQuaneVelAddinKernel> AddinCollection { get; }
        /// <summary>
        /// Gets an instance of an add-in kernel
        /// </summary>
        IQuaneVelAddinKernel GetAddin(string id);
        /// <summary>
        /// Gets an instance of an window descriptor
        /// </summary>
        /// <remarks>
        ///  Window descriptor is not included to the window elements collection !!!
        ///  Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IQuaneVelWindow GetWindow(string id);
        /// <summary>
        /// Gets a Windows control. This control can be embedded into an embracing Windows User Control
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IAsyncResult BeginGetWindowControl(IQuaneVelDescriptor src, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string typinfo, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IQuaneVelWindow EndGetWindowControl(IAsyncResult asyncResult);
        /// <summary>
        /// Raised when an external control is to be set into the UI kernel. Its arguments type is
        /// the only contract shown here for what handlers receive.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventSetExternalControlArgs> SetExternalControlEvent;
        /// <summary>
        /// A value representing the GUI thread invoker
        /// </summary>
        IQuaneVelGUIThreadInvoker GUIThreadInvoker { get; }
        /// <summary>
        /// Occurs after controller inizialisation complete and DUI should be initialised
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> InitialiseFinishedEvent;
        /// <summary>
        /// A value representing the current language
        /// </summary>
        int Language { get; }
        /// <summary>
        /// A value to get the pointer of QuaneVelKernel
        /// to provide this pointer for every new node creation via IQuaneVelUIKernel.GetAddin(ID)
        /// </summary>
        IQuaneVelKernel QuaneVelKernel { get; }
        /// <summary>
        /// Occurs before Unload of Kernel is prepared 
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs> PrepareUIKernelUnload;
        /// <summary>
        /// A value representing the program instance parameters
        /// </summary>
        IQuaneVelProgramParameter ProgramParameter { get; }
        /// <summary>
        /// Shows the device menu of the given project node
        /// </summary>
        /// <param name="invokeid">
        /// a unique id to identify a invoke (it is needed when event callback is used)
        /// </param>
        /// <param name="node">
        /// the project node whose device menu is shown
        /// </param>
        /// <param name="callback">
        /// asynchronous callback
        /// </param>
        /// <param name="state">
        /// user provided state (can be null)
        /// </param>
        IAsyncResult BeginShowDeviceMenu(string invokeid, IQuaneVelProjectNode node, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        ///  result can be queried with ShowDeviceMenuEvent
        /// </returns>
        bool EndShowDeviceMenu(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs if device menu shown is called
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs> ShowDeviceMenuEvent;
        /// <summary>
        /// Shows a message box
        /// </summary>
        /// <param name="invokeid">
        /// unique id of the invocation. must be a valid id (guid).
        /// </param> 
        /// <param name="src">
        /// identifier of the descriptor of the source object
        /// </param>
        /// <param name="message">
        /// the message to display
        /// </param>
        /// <param name="title">
        /// the title of the message box
        /// </param>
        /// <param name="typ">
        /// Typ of the message box to display (see QuaneVelEnumMessageTypes)
        /// </param>
        IAsyncResult BeginShowMessageBox(string invokeid, IQuaneVelDescriptor src, string message, string title, JALREFEN.Enumerations.QuaneVelEnumMessageTypes typ, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// Returns the result from Messagebox. The message return event occurs after this method is executed 
        /// </returns>
        JALREFEN.Enumerations.QuaneVelEnumMessageReturn EndShowMessageBox(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after a message box request was submitted
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventShowMessageBoxValidArgs> ShowMessageBoxValidEvent;
        /// <summary>
        /// Occurs after a message box action was finished
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionShowMessageBoxArgs> ShowMessageBoxEvent;
        /// <summary>
        /// Shows a modal window (Windows Form or XSL Template) or external executble
        /// </summary>
        /// <param name="invokeid">
        /// a unique id to identify a with external executables (it has no meaning with the other types). In case of usage 
        /// with external executables this id is needed to terminate the showmodalwindow method. Termination of external 
        /// executables terminates application.
        /// </param>
        /// <param name="src">
        /// this parameter identifies the source object signalling the need to open the an window
        /// </param>
        /// <param name="uityp">
        /// This parameter identifies the type of user interface to open and is used in combination with the typinfo and ctrl 
        /// parameters together which typinfo is the path of a XSL template file, and ctrl can be a user control in the case of 
        /// a Windows Formular. (see also QuaneVelEnumUserinterfaceType)
        /// </param>
        /// <param name="typinfo">
        /// typeinfo is the path of a XSL template file. (e.g. when uityp = mt_xmlreport)
        /// </param>
        /// <param name="windowloadedcallback">
        /// optional: a callback which is invoked when the shown window is loaded. If more windows are open this callback
        /// identifies to which one the actual modal window fits
        /// </param>
        /// <param name="ctrl">
        /// this param is only valid for uityp = mt_wincontrol. Here the Windows user control which should be loaded inside an embedding Windows 
        /// Kernel can be passed
        /// </param>
        /// <param name="defershowdialog">
        /// switches to show a modal dialog
        /// </param>
        /// <remarks>
        ///  Shows a modal window (Windows Form or XSL Template) or external executble<br />
        ///  After modal window was shown the event ShowWindowEvent occurs after completion (closing of window)
        /// </remarks>
        IAsyncResult BeginShowModalWindow(string invokeid, IQuaneVelDescriptor src, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string typinfo, EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> windowloadedcallback, IQuaneVelControl ctrl, bool defershowdialog, AsyncCallback callback, object state);
        /// <summary>
        /// Shorter form of the modal-window call above, without a control and without the
        /// defer-show flag. It should only be used when uityp does not need a control, since ctrl
        /// applies only to mt_wincontrol. For external executables the invokeid is still the handle
        /// needed to end the modal window. The result is still taken with EndShowModalWindow.
        /// </summary>
        IAsyncResult BeginShowModalWindow(string invokeid, IQuaneVelDescriptor src, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string typinfo, EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> windowloadedcallback, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// with external executables returns the return code of that application otherwise no relevant result can be queried with show modal window event. 
        /// After modal window was shown the event ShowWindowEvent occurs after completion (closing of window)
        /// </returns>
        string EndShowModalWindow(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after show modal window request was submitted (but has not been shown yet) programs may decide whether this event is treated as valid and 
        /// to dis/allow the user to work with other DTM nodes after showmodalwindow command was submitted. if the event is canceled (Cancel = true) no other nodes can be altered
        /// until termination of modal window
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventShowWindowValidArgs> ShowModalWindowValidEvent;
        /// <summary>
        /// Occurs after show modal window request was submitted programs can ask with the given parameters what modal window is invoked by the DTM. Time needed to open a modal 
        /// window depends on the complexity and does not mean that the interface is open at the same time. Registration of WindowLoadEvent is necessary to check that the window is open
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionShowWindowArgs> ShowModalWindowEvent;
        /// <summary>
        /// Shows a non-modal progress window
        /// </summary>
        /// <param name="invokeid">
        /// a unique id to identify a invoke (it is needed when event callback is used)
        /// </param>
        /// <param name="src">
        /// this parameter identifies the source object signalling the need to open the an progress window
        /// </param>
        /// <remarks>
        /// After progress window was shown the event ShowNonModalProgressWindowEvent occurs after completion
        /// </remarks>
        IAsyncResult BeginShowNonModalProgressWindow(string invokeid, IQuaneVelDescriptor src, string title, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        string EndShowNonModalProgressWindow(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after show progress window request was submitted (but has not been shown yet)
        /// programs may decide whether this event is treated as valid and to according do (Cancel the request). if the event
        /// is canceled (Cancel = true) no progress window will be shown
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventShowProgressWindowValidArgs> ShowNonModalProgressWindowValidEvent;
        /// <summary>
        /// Occurs after show progress window request was submitted programs can ask with the given parameters what progress window is invoked by the DTM
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionShowProgressWindowArgs> ShowNonModalProgressWindowEvent;
        /// <summary>
        /// Shows a plant node menu of given node 
        /// </summary>
        IAsyncResult BeginShowPlantNodeMenu(string invokeid, IQuaneVelPlantNode node, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        ///  result can be queried with ShowPlantNodeMenuEvent
        /// </returns>
        bool EndShowPlantNodeMenu(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs if plant node menu shown is called
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionPlantNodeArgs> ShowPlantNodeMenuEvent;
        /// <summary>
        /// Occurs if internal progress state is advanced
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventProgressArgs> ProgressEvent;
        /// <summary>
        /// Occurs if the external progress window should be set
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventSetExternalProgressWindowArgs> SetExternalProgressWindow;
        /// <summary>
        /// Shows a progress window. The modality and the user interface depends on the configuration of the QuaneVel program.
        /// </summary>
        /// <param name="invokeid">
        /// unique id of the invocation. must be a valid id
        /// </param>
        /// <param name="src">
        /// identifier of the descriptor of the source object
        /// </param>
        /// <param name="title">
        /// the title of the progress window displayed progress window 
        /// </param>
        IAsyncResult BeginShowProgressWindow(string invokeid, IQuaneVelDescriptor src, string title, EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> windowloadedcallback, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// Returns the result from progress window. The progress return event occurs after this method is executed 
        /// </returns>
        string EndShowProgressWindow(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after show progress window request was submitted (but has not been shown yet)
        /// programs may decide whether this event is treated as valid and to according do (Cancel the request). if the event
        /// is canceled (Cancel = true) no progress window will be shown
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventShowProgressWindowValidArgs> ShowProgressWindowValidEvent;
        /// <summary>
        /// Occurs after show progress window request was submitted programs can ask with the given parameters what progress window is invoked by the DTM
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionShowProgressWindowArgs> ShowProgressWindowEvent;
        /// <summary>
        /// Shows a unmodal child window which either as an Windows control or an external XSLTemplate application.
        /// </summary>
        /// <param name="invokeid">
        /// a unique id to identify a invoke (it is needed when event callback is used)
        /// </param>
        /// <param name="src">
        /// this parameter identifies the source object signalling the need to open the an unmodal window
        /// </param>
        /// <param name="uityp">
        /// This parameter identifies the type of user interface and is used in combination with the typinfo  
        /// parameter together which typinfo is the path of a XSL template file.
        /// </param>
        /// <param name="typinfo">
        /// typeinfo is the path of a XSL template file. (e.g. when uityp = mt_xmlreport)
        /// </param>
        /// <param name="ctrl">
        /// this param is only valid for uityp = mt_wincontrol. Here the Windows user control which should be loaded inside an embedding Windows 
        /// Kernel can be passed
        /// </param>
        /// <remarks>
        /// After unmodal window is shown the event ShowWindowEvent occurs after completion. Windows can be left open 
        /// after project file was closed
        /// </remarks>
        IAsyncResult BeginShowWindow(string invokeid, IQuaneVelDescriptor src, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string typinfo, IQuaneVelControl ctrl, AsyncCallback callback, object state);
        /// <summary>
        /// Shorter form of the non-modal window call above, without a control. Use the longer
        /// overload for mt_wincontrol, the only type for which a control is meaningful. The result
        /// is still taken with EndShowWindow.
        /// </summary>
        IAsyncResult BeginShowWindow(string invokeid, IQuaneVelDescriptor src, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string typinfo, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        ///  result can be queried with ShowWindowEvent
        /// </returns>
        string EndShowWindow(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after the window request was submitted (but has not been shown yet), programs may to decide whether this event is treated as valid and 
        /// to according do (Cancel the request). Cancel specifies whether an action should be canceled.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventShowWindowValidArgs> ShowWindowValidEvent;
        /// <summary>
        /// is signaled after a window request was submitted programs can ask with the given parameters what window is invoked. Time needed to open a 
        /// window depends on the complexity and does not mean that the interface is open at the same time 
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionShowWindowArgs> ShowWindowEvent;
        /// <summary>
        /// Signals that the single instance must be loaded with current set of command-line parameters.
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventSingleInstanceReloadedArgs> SingelInstanceReloadedEvent;
        /// <summary>
        /// Starts an asynchronous action which temporarily blocks all objects
        /// </summary>
        /// <param name="invokeid">
        /// a unique id to identify a invoke (it is needed when event callback is used)
        /// </param>
        /// <param name="title">
        /// the title of the progress window displayed
        /// </param>
        /// <param name="actioncol">
        /// a read-only collection of action providers to execute
        /// </param>
        IAsyncResult BeginStartAsyncAction(string invokeid, string title, ReadOnlyCollection<IQuaneVelAsyncActionProvider> actioncol, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true when the action was finished; otherwise false (vetoed)
        /// </returns>
        bool EndStartAsyncAction(IAsyncResult asyncResult);
        /// <summary>
        /// Occurs after action request was submitted programs can ask with the given parameters what action is invoked
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventActionStartAsyncActionArgs> StartAsyncActionEvent;
        /// <summary>
        /// Gets a instance of an instance of a IQuaneVelSystemInformation object
        /// </summary>
        /// <remarks>
        /// Result can always be queried with IQuaneVelDescriptor.LastResultEvent
        /// </remarks>
        IQuaneVelSystemInformation SystemInformation { get; }
        /// <summary>
        /// Gets the read-only collection of window descriptor
        /// </summary>
        ReadOnlyCollection<IQuaneVelWindow> WindowCollection { get; }
        /// <summary>
        /// Occurs if a window is loaded
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> WindowLoadEvent;
        /// <summary>
        /// Occurs if a window is unloaded
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> WindowUnloadEvent;
    }
}
