/*
 * Creates and owns the project, catalogue, clipboard, plant, database, log, load action and user
 * authentication, and gives the frame access to them. It serves as action, diagnosis and error
 * handler itself, and the matching properties return this. BeginInitialise must come first: it
 * stores the UI kernel that CatalogueFileName and GetAddin rely on, loads the device catalogue and
 * creates the update manager. BeginTerminate clears the project and drops the update manager and
 * the UI kernel again. The kernel also keeps the current selection of each tree and raises an
 * event when one is set.
 */
using System;
using System.Collections.ObjectModel;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;
using PWUtil5;
using SOLRIREL.Catalogue;
using SOLRIREL.Clipboard;
using SOLRIREL.Database;
using SOLRIREL.General;
using SOLRIREL.Log;
using SOLRIREL.Plant;
using SOLRIREL.Project;

namespace SOLRIREL
{
    /// <summary>
    /// The business kernel of the frame. The frame loads it by its registry settings (PATH and
    /// OBJECT under ...\SOLRIREL), starts it with its UI kernel and reaches project, catalogue,
    /// clipboard, plant, database, log, error handler, diagnosis and update manager through it.
    /// The add-ins it hands on to are those of the UI kernel (IQuaneVelUIKernel.AddinCollection).
    /// </summary>
    public partial class clsQuaneVelKernel : IQuaneVelKernel, IQuaneVelKernelInt
    {
        /// <summary>
        /// The fixed identity of this kernel, returned by Id.
        /// </summary>
        internal const string CKERNELID = "{5A3F0E62-7C1B-4E36-9D2A-0B8C4F61D7E3}";

        #region Variablen

        /// <summary>
        /// Null before BeginInitialise and after BeginTerminate. GetAddin copes with null, while
        /// CatalogueFileName requires it to be set.
        /// </summary>
        private IQuaneVelUIKernel m_UIKernel = null;
        private readonly clsProject m_Project;
        private readonly clsCatalogue m_Catalogue;
        private readonly clsClipboard m_Clipboard;
        private readonly clsPlant m_Plant;
        private readonly clsDatabase m_Database;
        private readonly clsLog m_Log;
        private readonly clsLoadAction m_LoadAction;
        private readonly clsUserAuthentication m_UserAuthentication;
        private IQuaneVelUpdateManager m_UpdateManager = null;

        private IQuaneVelCatalogueNode m_SelectedCatalogueNode = null;
        private IQuaneVelClipboardNode m_SelectedClipboardNode = null;
        private IQuaneVelPlantNode m_SelectedPlantNode = null;
        private IQuaneVelProjectNode m_SelectedProjectNode = null;

        #endregion

        #region Construktor

        /// <summary>
        /// The parts built with this receive a kernel whose UI kernel is still null; anything of
        /// theirs that needs it can only work after BeginInitialise.
        /// </summary>
        public clsQuaneVelKernel()
        {
            m_Log = new clsLog();
            m_Database = new clsDatabase();
            m_Catalogue = new clsCatalogue(this);
            m_Project = new clsProject(this);
            m_Clipboard = new clsClipboard(this);
            m_Plant = new clsPlant(this);
            m_LoadAction = new clsLoadAction();
            m_UserAuthentication = new clsUserAuthentication();
        }

        #endregion

        #region IQuaneVelKernelInt

        public IAsyncResult BeginInitialise(IQuaneVelUIKernel kernel, AsyncCallback callback, object state)
        {
            // Stored first, because CatalogueFileName below reads the UI kernel's settings path.
            m_UIKernel = kernel;
            // PWDebug sends its log and error entries to this kernel from now on.
            PWDebug.Initialize(this);
            try
            {
                // A missing or unreadable catalogue does not stop start-up: the message goes to
                // the error handler and the log, and initialisation still returns true.
                m_Catalogue.Load(CatalogueFileName);
            }
            catch (Exception ex)
            {
                AddError(this, ex.Message);
            }
            // Created after the catalogue load, and created anew on each initialise.
            m_UpdateManager = new SOLRIREL.UpdateManager.clsPWUpdateManager(this);
            AddLog(QuaneVelEnumLogTyp.ID_LOG_TRACE, "SOLRIREL initialised");
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndInitialise(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginTerminate(AsyncCallback callback, object state)
        {
            // The project is cleared before the update manager is disposed and the UI kernel
            // reference is dropped.
            m_Project.Clear();
            // Disposed only if it implements IDisposable. UpdateManager reads null afterwards in
            // either case.
            IDisposable updatemanager = m_UpdateManager as IDisposable;
            if (updatemanager != null) updatemanager.Dispose();
            m_UpdateManager = null;
            AddLog(QuaneVelEnumLogTyp.ID_LOG_TRACE, "SOLRIREL terminated");
            // Ends the PWDebug link set up in BeginInitialise, after the last log entry of this
            // kernel.
            PWDebug.Terminate();
            m_UIKernel = null;
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndTerminate(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginSaveDeviceCatalogue(AsyncCallback callback, object state)
        {
            // Reports false instead of throwing when saving fails; the exception message goes to
            // the error handler and the log.
            bool res = false;
            try
            {
                m_Catalogue.Save(CatalogueFileName);
                res = true;
            }
            catch (Exception ex)
            {
                AddError(this, ex.Message);
            }
            return clsAsyncAction.Completed(res, callback, state);
        }

        public IQuaneVelUserAuthenticationInt UserAuthentication { get { return m_UserAuthentication; } }

        #endregion

        #region IQuaneVelDescriptor

        public string Id { get { return CKERNELID; } }

        public string Version { get { return QuaneVel.PWVersion.CVERSION; } }

        public QuaneVelEnumObjectTyp ObjectTyp { get { return QuaneVelEnumObjectTyp.ID_SOLRIREL; } }

        #endregion

        #region IQuaneVelKernel

        public IQuaneVelAction Action { get { return this; } }

        public IQuaneVelCatalogue Catalogue { get { return m_Catalogue; } }

        public IQuaneVelClipboard Clipboard { get { return m_Clipboard; } }

        [Obsolete("use IQuaneVelProject instead", false)]
        public IQuaneVelDatabase Database { get { return m_Database; } }

        public IQuaneVelDiagnosis Diagnosis { get { return this; } }

        public IQuaneVelErrorHandler ErrorHandler { get { return this; } }

        public IQuaneVelLoadAction LoadAction { get { return m_LoadAction; } }

        public IQuaneVelProject Project { get { return m_Project; } }

        public IQuaneVelLog Log { get { return m_Log; } }

        public IQuaneVelPlant Plant { get { return m_Plant; } }

        public IQuaneVelUpdateManager UpdateManager { get { return m_UpdateManager; } }

        public IQuaneVelUIKernel UserInterface { get { return m_UIKernel; } }

        public string UserName { get { return m_UserAuthentication.UserName; } }

        public QuaneVelEnumUserRole UserRole { get { return m_UserAuthentication.UserRole; } }

        public IAsyncResult BeginRegisterType(Type type, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndRegisterType(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }

        public event EventHandler<QuaneVelEventBeforeActionBaseArgs> TransactionStartEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> TransactionEndEvent;

        #endregion

        #region Selected nodes

        public IQuaneVelCatalogueNode SelectedCatalogueNode { get { return m_SelectedCatalogueNode; } }
        public IQuaneVelClipboardNode SelectedClipboardNode { get { return m_SelectedClipboardNode; } }
        public IQuaneVelPlantNode SelectedPlantNode { get { return m_SelectedPlantNode; } }
        public IQuaneVelProjectNode SelectedProjectNode { get { return m_SelectedProjectNode; } }

        public event EventHandler<QuaneVelEventActionCatalogueNodeArgs> SetSelectedCatalogueNodeEvent;

        /// <summary>Selection of the update manager's catalogue list; nothing in this kernel sets it.</summary>
        public IQuaneVelCatalogueNode SelectedUpdateManagerCatalogueNode { get { return null; } }

        /// <summary>
        /// Handlers added here are discarded, which fits a selection that always reads null.
        /// </summary>
        public event EventHandler<QuaneVelEventActionCatalogueNodeArgs> SetSelectedUpdateManagerCatalogueNodeEvent { add { } remove { } }
        public event EventHandler<QuaneVelEventActionClipboardNodeArgs> SetSelectedClipboardNodeEvent;
        public event EventHandler<QuaneVelEventActionPlantNodeArgs> SetSelectedPlantNodeEvent;
        public event EventHandler<QuaneVelEventActionProjectNodeArgs> SetSelectedProjectNodeEvent;

        /// <summary>
        /// No check is made here: any catalogue node, or null, is stored, and the event reports
        /// success.
        /// </summary>
        public IAsyncResult BeginSetSelectedCatalogueNode(string invokeid, IQuaneVelCatalogueNode node, AsyncCallback callback, object state)
        {
            m_SelectedCatalogueNode = node;
            SetSelectedCatalogueNodeEvent?.Invoke(this, new QuaneVelEventActionCatalogueNodeArgs(invokeid, true, null, node));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndSetSelectedCatalogueNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginSetSelectedClipboardNode(string invokeid, IQuaneVelClipboardNode node, AsyncCallback callback, object state)
        {
            m_SelectedClipboardNode = node;
            SetSelectedClipboardNodeEvent?.Invoke(this, new QuaneVelEventActionClipboardNodeArgs(invokeid, true, null, node));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndSetSelectedClipboardNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginSetSelectedPlantNode(string invokeid, IQuaneVelPlantNode node, AsyncCallback callback, object state)
        {
            m_SelectedPlantNode = node;
            SetSelectedPlantNodeEvent?.Invoke(this, new QuaneVelEventActionPlantNodeArgs(invokeid, true, null, node));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndSetSelectedPlantNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        public IAsyncResult BeginSetSelectedProjectNode(string invokeid, IQuaneVelProjectNode node, AsyncCallback callback, object state)
        {
            // A node no longer in the project, e.g. the source of a window left open, is not selected.
            if (node != null && m_Project.GetProjectNode(node.Id) != node) return clsAsyncAction.Completed(false, callback, state);
            // Reaching this point, node is either null or the very instance the project holds
            // under its id, so a different object with the same id is refused too.
            m_SelectedProjectNode = node;
            SetSelectedProjectNodeEvent?.Invoke(this, new QuaneVelEventActionProjectNodeArgs(invokeid, true, null, node));
            return clsAsyncAction.Completed(true, callback, state);
        }

        public bool EndSetSelectedProjectNode(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        #endregion

        #region Intern

        internal clsProject ProjectInt { get { return m_Project; } }
        internal clsCatalogue CatalogueInt { get { return m_Catalogue; } }
        internal clsClipboard ClipboardInt { get { return m_Clipboard; } }
        internal clsPlant PlantInt { get { return m_Plant; } }
        internal clsDatabase DatabaseInt { get { return m_Database; } }
        internal clsLoadAction LoadActionInt { get { return m_LoadAction; } }

        /// <summary>
        /// The device catalogue lives in the frame's common data folder (its path ends with a
        /// backslash, which is no separator under Mono).
        /// </summary>
        internal string CatalogueFileName
        {
            // Example: a settings path with a trailing backslash has it trimmed, and Combine then
            // joins DeviceCatalogue.xml with the platform's own separator.
            get { return System.IO.Path.Combine(m_UIKernel.SystemInformation.CommonAppSettingsPath.TrimEnd('\\'), "DeviceCatalogue.xml"); }
        }

        internal void AddLog(QuaneVelEnumLogTyp typ, string text)
        {
            // Each entry gets a fresh id from clsGuid and names this kernel as its source. The log
            // call is started but not ended.
            m_Log.BeginAdd(clsGuid.GetGuid(false), this, null, typ, text, null, null);
        }

        /// <summary>
        /// Writes one error-handler entry and then one error log entry with the same text.
        /// </summary>
        internal void AddError(IQuaneVelDescriptor src, string text)
        {
            ((IQuaneVelErrorHandler)this).BeginAdd(clsGuid.GetGuid(false), src, text, null, null);
            AddLog(QuaneVelEnumLogTyp.ID_LOG_ERROR, text);
        }

        /// <summary>
        /// The device object of a node whose catalogue node is gone is found again by its id among
        /// the add-ins of the UI kernel.
        /// </summary>
        internal IQuaneVelDeviceObjectInt GetDeviceObject(string id)
        {
            return GetAddin(id) as IQuaneVelDeviceObjectInt;
        }

        internal IQuaneVelAddinKernel GetAddin(string id)
        {
            // An empty id, or a kernel not yet initialised or already terminated, yields null
            // without scanning.
            if (string.IsNullOrEmpty(id) || m_UIKernel == null) return null;
            // A linear scan that returns the first add-in with an equal Id; null entries in the
            // collection are skipped.
            foreach (IQuaneVelAddinKernel addin in m_UIKernel.AddinCollection)
            {
                if (addin != null && addin.Id == id) return addin;
            }
            return null;
        }

        /// <summary>
        /// Clears the selections that point into a project that is closed or into removed nodes.
        /// </summary>
        internal void ResetSelection(string invokeid, bool all)
        {
            // With all set, the selection is cleared unconditionally; otherwise it is cleared only
            // when the project no longer holds a node with that id.
            if (m_SelectedProjectNode != null && (all || m_Project.GetProjectNode(m_SelectedProjectNode.Id) == null))
            {
                // Clearing goes through the Begin method, so SetSelectedProjectNodeEvent is raised
                // with null; a null node always passes the membership check there.
                BeginSetSelectedProjectNode(invokeid, null, null, null);
            }
            // The same rule applies to the plant selection; the catalogue and clipboard selections
            // are left unchanged.
            if (m_SelectedPlantNode != null && (all || m_Plant.GetPlantNode(m_SelectedPlantNode.Id) == null))
            {
                BeginSetSelectedPlantNode(invokeid, null, null, null);
            }
        }

        #endregion
    }
}
