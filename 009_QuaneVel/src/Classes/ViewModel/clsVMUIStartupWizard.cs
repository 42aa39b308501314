/*
 * Drives the home page shown at start-up. The constructor fills four lists: main actions, recent
 * files and template files that still exist on disk, and add-in actions built from the last
 * project and the device menu's EPA actions. Recent files show at most four entries plus an item
 * that expands to the full list, which then offers an item to reduce it again. Each action and
 * file item gets Action_CloseUI as its completion callback. New or open project events from
 * SOLRIRELAction lead to the same InternalCloseUI on the GUI thread, which closes the page once
 * and selects a project node.
 */
using QuaneVel.Classes.Actions;
using QuaneVel.Classes.Data;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using JALREFEN.Struct;
using PWUtil.WPF.Classes.Action;
using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil5;
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMUIStartupWizard : clsVMUIChildContentBase
    {
        /// <summary>
        /// Number of recent files shown before the list is expanded.
        /// </summary>
        private const int CMINFILECOUNT = 4;

        #region private member
        private List<clsAction> m_AddinActionList = new List<clsAction>();
        /// <summary>
        /// Every recent file that exists on disk; m_LastFileList shows a slice of it.
        /// </summary>
        private List<clsVMStartupUiFileItem> m_AllLastFileList = new List<clsVMStartupUiFileItem>();
        /// <summary>
        /// Non-null while the page still listens for project events; InternalCloseUI checks and
        /// clears it so its work runs once.
        /// </summary>
        private EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectArgs> m_DlgtNewProejctCallback = null;
        /// <summary>
        /// Holds file items plus the expand or reduce item, hence the common base type.
        /// </summary>
        private List<clsVMStartupUiItem> m_LastFileList = new List<clsVMStartupUiItem>();
        private bool m_LastFileListVisible = true;
        private List<clsAction> m_MainActionList = new List<clsAction>();
        private List<clsVMStartupUiFileItem> m_TemplateFileList = new List<clsVMStartupUiFileItem>();
        private bool m_TemplateFileListVisible = true;
        #endregion

        public clsVMUIStartupWizard(string lastproject, System.Windows.Controls.Image lastprojectimage = null)
            : base()
        {
            modVersion.QuaneVelVersion info = new modVersion.QuaneVelVersion();
            TorneRo.App myapp = (TorneRo.App)Application.Current;
            PWUtil.Language.Classes.Language localLanguage = myapp.MainLanguage;
            modVersion.LoadVersion(ref info, "");
            // The version info overrides the field's default, so the template list starts hidden
            // when StartWidgetTemplateMode is 0.
            m_TemplateFileListVisible = info.StartWidgetTemplateMode != 0;
            CommandToggleLastFileListVisible = new clsCommand(CommandToggleLastFileListVisible_Action);
            CommandToggleTemplateFileListVisible = new clsCommand(CommandToggleTemplateFileListVisible_Action);

            // The new project action is offered only with this user role, while open project is
            // always offered.
            if (PWApp.UserRoleFlag(JALREFEN.Enumerations.QuaneVelEnumUserRole.acpPropertyManipulationDd))
            {
                clsAction action;
                action = new clsActionNewProject(Action_CloseUI, false);
                action.Caption = localLanguage.GetString(LanguageSectionName, "btNewProject", "New project");
                action.Tooltip = action.Caption;
                m_MainActionList.Add(action);
            }
            {
                clsAction action;
                action = new clsActionOpenProject(Action_CloseUI);
                action.Caption = localLanguage.GetString(LanguageSectionName, "btOpenProject", "Open project");
                action.Tooltip = action.Caption;
                m_MainActionList.Add(action);
            }
            IList<clsFileDescription> recentlist = myapp.RecentFileList;
            int fileitemmax;
            if (recentlist != null && recentlist.Count > 0)
            {
                foreach (clsFileDescription filedesc in recentlist)
                {
                    // Files missing from disk are dropped, so the counts below refer to existing
                    // files only.
                    if (File.Exists(filedesc.Filename))
                    {
                        m_AllLastFileList.Add(new clsVMStartupUiFileItem(filedesc, Action_CloseUI, false));
                    }
                }

            }
            // Example: six existing recent files give the first four plus an expand item, while
            // three give all three and no expand item.
            fileitemmax = CMINFILECOUNT;
            if (m_AllLastFileList.Count < fileitemmax)
            {
                fileitemmax = m_AllLastFileList.Count;
            }
            for (int i = 0; i < fileitemmax; i++)
            {
                m_LastFileList.Add(m_AllLastFileList[i]);
            }
            if (fileitemmax < m_AllLastFileList.Count)
            {
                m_LastFileList.Add(new clsVMStartupUiExpandFileListeItem(LanguageSectionName, CommandExpandFileList_Action));
            }
            {
                List<clsFileDescription> templatelist = myapp.TemplateFileList;
                if (templatelist != null && templatelist.Count > 0)
                {
                    foreach (clsFileDescription item in templatelist)
                    {
                        if (File.Exists(item.Filename))
                        {
                            m_TemplateFileList.Add(new clsVMStartupUiFileItem(item, Action_CloseUI, true));
                        }
                    }

                }
            }
            // A null or empty last project adds no last project action.
            if (!System.String.IsNullOrEmpty(lastproject))
            {
                clsAction action;
                action = new clsActionOpenFile(lastproject, Action_CloseUI);
                action.Caption = localLanguage.GetString(LanguageSectionName, "btLastProject", "Last project");
                action.Tooltip = action.Caption;
                if (lastprojectimage != null)
                {
                    action.SetImage(lastprojectimage);
                }
                m_AddinActionList.Add(action);
            }
            List<clsAction> epalist = QuaneVel.Classes.Helper.clsDeviceMenuHelper.GetEPAList(PWApp, null);
            if (epalist != null && epalist.Count > 0)
            {
                foreach (clsAction action in epalist)
                {
                    // Add-in actions run Action_InitalizeAddinAction rather than Action_CloseUI.
                    action.ActionInitialize = Action_InitalizeAddinAction;
                    m_AddinActionList.Add(action);
                }
            }

            // One handler serves both events and is kept in a field so it can be removed in
            // InternalCloseUI or Dispose.
            m_DlgtNewProejctCallback = new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectArgs>(SOLRIRELAction_NewProjectEvent);
            PWApp.SOLRIRELAction.NewProjectEvent += m_DlgtNewProejctCallback;
            PWApp.SOLRIRELAction.OpenProjectEvent += m_DlgtNewProejctCallback;
        }

        #region public

        public List<clsAction> AddinActionList
        {
            get
            {
                return m_AddinActionList;
            }
        }

        public ICommand CommandToggleLastFileListVisible { get; private set; }

        public ICommand CommandToggleTemplateFileListVisible { get; private set; }

        public string LanguageSectionName
        {
            get
            {
                // dont't change ..
                return "ctrlUIStartupWizard";
            }
        }

        public List<clsVMStartupUiItem> LastFileList
        {
            get
            {
                return m_LastFileList;
            }
        }

        public bool LastFileListVisible
        {
            get
            {
                return m_LastFileListVisible;
            }
            set
            {
                if (m_LastFileListVisible != value)
                {
                    m_LastFileListVisible = value;
                    OnPropertyChanged("LastFileListVisible");
                }
            }
        }

        public List<clsAction> MainActionList
        {
            get
            {
                return m_MainActionList;
            }
        }

        public List<clsVMStartupUiFileItem> TemplateFileList
        {
            get
            {
                return m_TemplateFileList;
            }
        }

        public bool TemplateFileListVisible
        {
            get
            {
                return m_TemplateFileListVisible;
            }
            set
            {
                if (m_TemplateFileListVisible != value)
                {
                    m_TemplateFileListVisible = value;
                    OnPropertyChanged("TemplateFileListVisible");
                }
            }
        }

        /// <summary>
        /// A fixed text, not taken from the language file.
        /// </summary>
        public override System.String Caption
        {
            get
            {
                return "Home";
            }
        }

        /// <summary>
        /// Completion callback handed to the actions and file items; exceptions while closing are
        /// shown through PWDebug.ShowException rather than thrown.
        /// </summary>
        public void Action_CloseUI(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                InternalCloseUI();
                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// Closes the page through the host callback only, without removing the event handlers or
        /// selecting a project node as InternalCloseUI does.
        /// </summary>
        public void Action_InitalizeAddinAction(clsAction action)
        {
            try
            {

                PWDebug.TraceIn();

                CloseUI();

                PWDebug.TraceOut();

            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }
        #endregion

        /// <summary>
        /// Lists and event subscriptions are dropped only when disposing. The handler field is
        /// cleared in both cases, which also makes a later InternalCloseUI do nothing.
        /// </summary>
        protected override bool Dispose(bool disposing)
        {
            if (disposing)
            {
                m_AddinActionList.Clear();
                m_LastFileList.Clear();
                m_MainActionList.Clear();
                m_TemplateFileList.Clear();

                if (m_DlgtNewProejctCallback != null)
                {
                    PWApp.SOLRIRELAction.NewProjectEvent -= m_DlgtNewProejctCallback;
                    PWApp.SOLRIRELAction.OpenProjectEvent -= m_DlgtNewProejctCallback;
                }
            }
            m_DlgtNewProejctCallback = null;
            return base.Dispose(disposing);
        }

        #region private

        /// <summary>
        /// Does its work only while the handler field is set and clears it first. Whichever comes
        /// first, an action callback or a project event, closes the page, and later calls return at
        /// once.
        /// </summary>
        private void InternalCloseUI()
        {
            try
            {
                PWDebug.TraceIn();

                if (m_DlgtNewProejctCallback != null)
                {
                    PWApp.SOLRIRELAction.NewProjectEvent -= m_DlgtNewProejctCallback;
                    PWApp.SOLRIRELAction.OpenProjectEvent -= m_DlgtNewProejctCallback;
                    m_DlgtNewProejctCallback = null;

                    // After the handlers are removed, CloseUI calls the close function the host
                    // registered.
                    CloseUI();

                    TorneRo.App app = (TorneRo.App)Application.Current;
                    IQuaneVelProjectNode pn = null;
                    // The window list is walked under the app's LockObject.
                    lock (((TorneRo.App)Application.Current).LockObject)
                    {
                        // Show next cnt only if its a clsVMQuaneVelUI,
                        // otherwise a other dialog (eg update) is already active
                        foreach (clsVMBaseUI baseui in app.WindowList)
                        {
                            if (baseui is ViewModel.clsVMQuaneVelUI)
                            {
                                // The first clsVMQuaneVelUI whose Source is a project node is
                                // used, and the search stops there.
                                pn = ((ViewModel.clsVMQuaneVelUI)baseui).Source as IQuaneVelProjectNode;
                                if (pn != null)
                                {
                                    break;
                                }
                            }
                        }
                    }
                    if (pn != null)
                    {
                        // Selection starts asynchronously with a new id and no callback; its
                        // result is not awaited here.
                        app.PWApp.SOLRIREL.BeginSetSelectedProjectNode(PWUtil5.clsGuid.GetGuid(false), pn, null, null);
                    }
                }

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        /// <summary>
        /// A new list is assigned and the property raised, since a List does not report changes to
        /// the view by itself. The reduce item takes the place of the expand item at the end.
        /// </summary>
        private void CommandExpandFileList_Action()
        {
            try
            {
                PWDebug.TraceIn();

                m_LastFileList = new List<clsVMStartupUiItem>();
                for (int i = 0; i < m_AllLastFileList.Count; i++)
                {
                    m_LastFileList.Add(m_AllLastFileList[i]);
                }
                m_LastFileList.Add(new clsVMStartupUiReduceFileListeItem(LanguageSectionName, CommandReduceFileList_Action));
                OnPropertyChanged("LastFileList");

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        private void CommandReduceFileList_Action()
        {
            try
            {
                PWDebug.TraceIn();

                // This runs only from the reduce item, which exists only after expanding a list of
                // more than four files, so the first four entries are present.
                m_LastFileList = new List<clsVMStartupUiItem>();
                for (int i = 0; i < CMINFILECOUNT; i++)
                {
                    m_LastFileList.Add(m_AllLastFileList[i]);
                }
                m_LastFileList.Add(new clsVMStartupUiExpandFileListeItem(LanguageSectionName, CommandExpandFileList_Action));
                OnPropertyChanged("LastFileList");

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        private void CommandToggleLastFileListVisible_Action()
        {
            try
            {
                PWDebug.TraceIn();

                // Goes through the property setter so the view is notified.
                LastFileListVisible = !LastFileListVisible;

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        private void CommandToggleTemplateFileListVisible_Action()
        {
            try
            {
                PWDebug.TraceIn();

                TemplateFileListVisible = !TemplateFileListVisible;

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        private void SOLRIRELAction_NewProjectEvent(object sender, JALREFEN.EventArgs.QuaneVelEventActionProjectArgs e)
        {
            // InternalCloseUI is queued on the GUI thread invoker instead of running inside the
            // event.
            PWApp.PWPO.GUIThreadInvoker.BeginInvoke(new Action(InternalCloseUI));
        }
        #endregion

    }
}
