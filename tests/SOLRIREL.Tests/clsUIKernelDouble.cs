/*
 * Plays the frame's UI kernel for the kernel under test. The kernel receives it on initialisation
 * and gets from it the add-in list, system information and message boxes. The add-in list is a
 * plain list that tests fill or clear; AddinCollection wraps that list rather than copying it, so
 * each change shows through. Message boxes and started async actions are only recorded, and each
 * message box is answered at once with the value in Answer. All folder paths point to the
 * fixture's temporary folder, and members outside this role throw NotImplementedException.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using Microsoft.Win32;

using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using PWUtil5;

namespace SOLRIREL.Tests
{
    /// <summary>
    /// Test double of the frame's UI kernel (clsPWPO), which the frame hands to the kernel in
    /// BeginInitialise: it holds the loaded add-ins, answers message boxes with a set answer and
    /// keeps its data folders in a temporary directory.
    /// </summary>
    internal class clsUIKernelDouble : IQuaneVelUIKernel, IQuaneVelSystemInformation
    {
        /// <summary>
        /// Filled by the fixture with the device-object double; a test may clear it before
        /// restarting the kernel.
        /// </summary>
        internal readonly List<IQuaneVelAddinKernel> Addins = new List<IQuaneVelAddinKernel>();
        /// <summary>
        /// The text of every message box shown, in order.
        /// </summary>
        internal readonly List<string> Messages = new List<string>();
        /// <summary>
        /// Each action collection handed to BeginStartAsyncAction.
        /// </summary>
        internal readonly List<ReadOnlyCollection<IQuaneVelAsyncActionProvider>> StartedActions = new List<ReadOnlyCollection<IQuaneVelAsyncActionProvider>>();
        /// <summary>
        /// The answer given to every message box; it is OK unless a test sets another value before
        /// the call.
        /// </summary>
        internal QuaneVelEnumMessageReturn Answer = QuaneVelEnumMessageReturn.ID_MSGRC_OK;
        internal readonly string DataPath;

        internal clsUIKernelDouble(string datapath)
        {
            DataPath = datapath;
        }

        /// <summary>
        /// A read-only view over Addins, not a copy, so later changes to the list show through it.
        /// </summary>
        public ReadOnlyCollection<IQuaneVelAddinKernel> AddinCollection { get { return Addins.AsReadOnly(); } }

        /// <summary>
        /// The double serves its own system information.
        /// </summary>
        public IQuaneVelSystemInformation SystemInformation { get { return this; } }

        /// <summary>
        /// Records the text and completes at once with Answer. Unlike the device-object double, it
        /// puts the caller's callback and state into the result.
        /// </summary>
        public IAsyncResult BeginShowMessageBox(string invokeid, IQuaneVelDescriptor src, string message, string title, QuaneVelEnumMessageTypes typ, AsyncCallback callback, object state)
        {
            Messages.Add(message);
            AsyncResult<QuaneVelEnumMessageReturn> ar = new AsyncResult<QuaneVelEnumMessageReturn>(callback, state);
            ar.SetAsCompleted(Answer, true);
            return ar;
        }

        public QuaneVelEnumMessageReturn EndShowMessageBox(IAsyncResult asyncResult)
        {
            // Casts back to the result made above; an IAsyncResult of any other type throws
            // InvalidCastException.
            return ((AsyncResult<QuaneVelEnumMessageReturn>)asyncResult).EndInvoke();
        }

        public IAsyncResult BeginStartAsyncAction(string invokeid, string title, ReadOnlyCollection<IQuaneVelAsyncActionProvider> actioncol, AsyncCallback callback, object state)
        {
            // Only the collection is stored; no provider is run and no async result is created.
            StartedActions.Add(actioncol);
            return null;
        }

        // IQuaneVelSystemInformation
        public string Path { get { return DataPath; } }
        /// <summary>
        /// Every folder path, like Path above, returns the data folder itself.
        /// </summary>
        public string XSLTemplatePath { get { return DataPath; } }
        public string XMLTemplatePath { get { return DataPath; } }
        public string XMLSchemaPath { get { return DataPath; } }
        public string TemplatePath { get { return DataPath; } }
        // ends with a backslash as the frame's folder paths do (clsSystemInformation)
        public string CommonAppSettingsPath { get { return DataPath + "\\"; } }
        /// <summary>
        /// The registry paths are fixed strings, while the three registry keys below return null,
        /// so no registry key is opened.
        /// </summary>
        public string LocalMachineRegistryPath { get { return "Software\\QuaneVel\\QuaneVel 6.0\\"; } }
        public string LocalMachineRegistryCorePath { get { return "Software\\QuaneVel\\"; } }
        public string CurrentUserRegistryPath { get { return "Software\\QuaneVel\\QuaneVel 6.0\\"; } }
        public RegistryKey KeyMain { get { return null; } }
        public RegistryKey KeyAddins { get { return null; } }
        public RegistryKey KeySettings { get { return null; } }

        public string Id { get { return "{UIKERNELDOUBLE}"; } }
        public string Version { get { return "0"; } }
        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_PWPO; } }

        // Not used by the kernel.
        public IQuaneVelUIKernelAction Action { get { throw new NotImplementedException(); } }
        public IQuaneVelAddinKernel GetAddin(string id) { throw new NotImplementedException(); }
        public IQuaneVelWindow GetWindow(string id) { throw new NotImplementedException(); }
        public IAsyncResult BeginGetWindowControl(IQuaneVelDescriptor src, QuaneVelEnumUserinterfaceType uityp, string typinfo, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public IQuaneVelWindow EndGetWindowControl(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IQuaneVelGUIThreadInvoker GUIThreadInvoker { get { throw new NotImplementedException(); } }
        public int Language { get { throw new NotImplementedException(); } }
        public IQuaneVelKernel QuaneVelKernel { get { throw new NotImplementedException(); } }
        public IQuaneVelProgramParameter ProgramParameter { get { throw new NotImplementedException(); } }
        public IAsyncResult BeginShowDeviceMenu(string invokeid, IQuaneVelProjectNode node, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public bool EndShowDeviceMenu(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginShowModalWindow(string invokeid, IQuaneVelDescriptor src, QuaneVelEnumUserinterfaceType uityp, string typinfo, EventHandler<QuaneVelEventWindowArgs> windowloadedcallback, IQuaneVelControl ctrl, bool defershowdialog, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public IAsyncResult BeginShowModalWindow(string invokeid, IQuaneVelDescriptor src, QuaneVelEnumUserinterfaceType uityp, string typinfo, EventHandler<QuaneVelEventWindowArgs> windowloadedcallback, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public string EndShowModalWindow(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginShowNonModalProgressWindow(string invokeid, IQuaneVelDescriptor src, string title, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public string EndShowNonModalProgressWindow(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginShowPlantNodeMenu(string invokeid, IQuaneVelPlantNode node, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public bool EndShowPlantNodeMenu(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginShowProgressWindow(string invokeid, IQuaneVelDescriptor src, string title, EventHandler<QuaneVelEventWindowArgs> windowloadedcallback, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public string EndShowProgressWindow(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public IAsyncResult BeginShowWindow(string invokeid, IQuaneVelDescriptor src, QuaneVelEnumUserinterfaceType uityp, string typinfo, IQuaneVelControl ctrl, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public IAsyncResult BeginShowWindow(string invokeid, IQuaneVelDescriptor src, QuaneVelEnumUserinterfaceType uityp, string typinfo, AsyncCallback callback, object state) { throw new NotImplementedException(); }
        public string EndShowWindow(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public bool EndStartAsyncAction(IAsyncResult asyncResult) { throw new NotImplementedException(); }
        public ReadOnlyCollection<IQuaneVelWindow> WindowCollection { get { throw new NotImplementedException(); } }

        /// <summary>
        /// Declared to match the interface; the double raises none of these events.
        /// </summary>
        public event EventHandler<QuaneVelEventSetExternalControlArgs> SetExternalControlEvent;
        public event EventHandler<QuaneVelEventBaseArgs> InitialiseFinishedEvent;
        public event EventHandler<QuaneVelEventCancelBaseArgs> PrepareUIKernelUnload;
        public event EventHandler<QuaneVelEventActionProjectNodeArgs> ShowDeviceMenuEvent;
        public event EventHandler<QuaneVelEventShowMessageBoxValidArgs> ShowMessageBoxValidEvent;
        public event EventHandler<QuaneVelEventActionShowMessageBoxArgs> ShowMessageBoxEvent;
        public event EventHandler<QuaneVelEventShowWindowValidArgs> ShowModalWindowValidEvent;
        public event EventHandler<QuaneVelEventActionShowWindowArgs> ShowModalWindowEvent;
        public event EventHandler<QuaneVelEventShowProgressWindowValidArgs> ShowNonModalProgressWindowValidEvent;
        public event EventHandler<QuaneVelEventActionShowProgressWindowArgs> ShowNonModalProgressWindowEvent;
        public event EventHandler<QuaneVelEventActionPlantNodeArgs> ShowPlantNodeMenuEvent;
        public event EventHandler<QuaneVelEventProgressArgs> ProgressEvent;
        public event EventHandler<QuaneVelEventSetExternalProgressWindowArgs> SetExternalProgressWindow;
        public event EventHandler<QuaneVelEventShowProgressWindowValidArgs> ShowProgressWindowValidEvent;
        public event EventHandler<QuaneVelEventActionShowProgressWindowArgs> ShowProgressWindowEvent;
        public event EventHandler<QuaneVelEventShowWindowValidArgs> ShowWindowValidEvent;
        public event EventHandler<QuaneVelEventActionShowWindowArgs> ShowWindowEvent;
        public event EventHandler<QuaneVelEventSingleInstanceReloadedArgs> SingelInstanceReloadedEvent;
        public event EventHandler<QuaneVelEventActionStartAsyncActionArgs> StartAsyncActionEvent;
        public event EventHandler<QuaneVelEventWindowArgs> WindowLoadEvent;
        public event EventHandler<QuaneVelEventWindowArgs> WindowUnloadEvent;
    }
}
