/*
 * Serves as the view model behind the main content control. It builds the toolbar and project-view
 * actions, tracks which project tree item is selected and which user-interface view model is
 * displayed, and keeps both in step with the kernel's selected project node. SetMainCntCtrl must
 * run before anything is displayed: until then ShowUi only parks a startup view model, and
 * SetSelectedProjectNodeItem returns at once because the window header view model is still null.
 * Display requests pass through ShowUi or SetSelectedProjectNodeItem into the control's ShowUi and
 * then the private UIViewmodel setter, which disposes a replaced view model unless the shared
 * window list still holds it. m_LockObject guards the current view model and a re-entrancy flag on
 * selection, kernel events raised off the GUI thread are re-posted to it, and the two project-view
 * flags are read from the registry at construction and written back in TryClose.
 */
using TorneRo;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using QuaneVel.Classes.Actions;
using QuaneVel.Classes.Data;
using QuaneVel.Classes.Helper;
using QuaneVel.Controls;
using QuaneVel.Interfaces;
using QuaneVel.Print;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using PWUtil.Language.Classes;
using PWUtil.WPF.Attached.Window;
using PWUtil.WPF.Classes.Action;
using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil.WPF.Windows;
using PWUtil5;

namespace QuaneVel.Classes.ViewModel
{
    /// <summary>
    /// Besides the main-content behaviour inherited from clsVMMainCnt, the class implements
    /// IChildWindow. All state below is per instance, but the constructor subscribes to kernel-wide
    /// events, so every instance keeps receiving those events once it has been created.
    /// </summary>
    public class clsVMMainCntQuaneVel : clsVMMainCnt, IChildWindow
    {
        /// <summary>
        /// Section key passed to every language lookup in this class, both for the action captions
        /// and for the internal texts read in SetLanguage, so all of them must sit under this one
        /// section.
        /// </summary>
        private const string CLNGSECTION = "ctrlMainCntQuaneVel";
        private const string CDEF_PROJECTTEXT = "Project";
        /// <summary>
        /// This and the next constant are fallback diagnosis captions, used until SetLanguage
        /// replaces them and whenever the language has no entry for the key.
        /// </summary>
        private const string CDEF_DIAGNOSIS_ACTIVE = "Diagnose (active)";
        private const string CDEF_DIAGNOSIS_NOTACTIVE = "Diagnose (not active)";
        /// <summary>
        /// Sole entry of the project action list. UpdateDiagnosisButton swaps its image name and
        /// caption between the active and not-active states whenever the kernel's diagnosis flag
        /// changes.
        /// </summary>
        private clsAction m_DiagnosisAction;
        /// <summary>
        /// Rebuilt as a new list by UpdateMainActionList rather than edited in place, so bindings
        /// pick up the new set through the MainActionList change notification.
        /// </summary>
        private List<clsAction> m_MainActionList = null;
        /// <summary>
        /// Average of all running per-node progress values, computed in SetProgress. A value of 0
        /// or less collapses the progress line through ProgressVisible.
        /// </summary>
        private float m_Progress;
        private List<clsAction> m_ProjectActionList = null;
        private clsVMNodeItem m_SelectedProjectNodeItem;
        /// <summary>
        /// Re-entrancy flag for SetSelectedProjectNodeItem, tested and set under m_LockObject and
        /// cleared in its finally block. Any call that arrives while it is set, including one
        /// raised from inside the method through ShowUi or the kernel selection event, returns
        /// without doing anything.
        /// </summary>
        private bool m_SetSelectedProjectNodeBlocked = false;
        /// <summary>
        /// The view model the main control currently displays. It is only replaced through the
        /// UIViewmodel setter, so that dispose handling and the App's current-UI notification
        /// always run.
        /// </summary>
        private clsVMBaseUI m_UIViewmodel;
        private clsVMProjectView m_ViewModelProjectView;
        private clsVMWindowHeader m_ViewModelWindowHeader;
        /// <summary>
        /// The App's shared window list, taken in SetMainCntCtrl and null before then. View models
        /// held in it are not disposed when they stop being displayed.
        /// </summary>
        private ObservableCollection<clsVMBaseUI> m_WindowList;
        /// <summary>
        /// Maincontrol to which the viewmodel is connected
        /// </summary>
        private ctrlMainCntQuaneVel m_MainCntCtrl = null;

        /// <summary>
        /// Flag for loaded state.
        /// </summary>
        private bool m_Loaded = false;

        /// <summary>LockObject </summary>
        private object m_LockObject = new object();

        /// <summary>Indicates if the progress line is enabled</summary>
        private bool m_ProgressEnabled = true;

        /// <summary>Indiziert das ProgressModel der einzelenen Projectnodes</summary>
        private Dictionary<String, float> m_ProgressList = new Dictionary<String, float>();

        /// <summary>
        /// Caption used by UpdateProjectLabel while no project name is known. SetLanguage replaces
        /// it with the translated text.
        /// </summary>
        private String m_ProjectText = CDEF_PROJECTTEXT;
        private String m_DiagnosisActiveText = CDEF_DIAGNOSIS_ACTIVE;
        private String m_DiagnosisNotActiveText = CDEF_DIAGNOSIS_NOTACTIVE;
        /// <summary>
        /// Project name captured by Project_NameChangeEvent. It is blank when the kernel reports no
        /// name or a name ending in TP5 or TP6.
        /// </summary>
        private String m_ProjectName = "";
        /// <summary>
        /// View model requested through ShowUi before SetMainCntCtrl has run. SetMainCntCtrl
        /// replays it exactly once and then clears it. A later request made before loading
        /// overwrites an earlier one.
        /// </summary>
        private clsVMBaseUI m_StartupUiViewModel = null;
        /// <summary>
        /// Add-in UI that must stay in front. While it is displayed, SetSelectedProjectNodeItem
        /// leaves it in place instead of switching to the UI of the newly selected node.
        /// </summary>
        private clsVMBaseUI m_ForegroundUiViewModel = null;
        /// <summary>
        /// Project node stored together with m_StartupUiViewModel and handed to ShowUi when the
        /// startup UI is replayed.
        /// </summary>
        private IQuaneVelProjectNode m_StartupProjectNode = null;

        /// <summary>
        /// Ctor
        /// </summary>
        public clsVMMainCntQuaneVel()
        {
            //Projectviewactions
            m_ProjectActionList = new List<clsAction>();

            // Created with the not-active caption as a placeholder. The SetLanguage call at the
            // end of the constructor runs UpdateDiagnosisButton, which sets the caption and image
            // that match the kernel's current diagnosis state.
            m_DiagnosisAction = new clsAction("btDiagnose", m_DiagnosisNotActiveText, "ImageButtonDiagnose", Action_Diagnosis);
            // The caption of this action is managed by UpdateDiagnosisButton from its own
            // translated active and not-active texts, not from the action's key.
            m_DiagnosisAction.SupportsTranslation = false;
            // Keeps the button in step when the kernel switches diagnosis on or off. The handler
            // calls UpdateDiagnosisButton directly.
            PWApp.SOLRIREL.Diagnosis.ActiveEvent += Diagnosis_ActiveEvent;

            // The diagnosis action must already exist here, because SetLanguage loops over this
            // list and UpdateDiagnosisButton reads m_DiagnosisAction.
            m_ProjectActionList.Add(m_DiagnosisAction);

            //MainActions
            UpdateMainActionList();

            //Create projectview viewmodel
            m_ViewModelProjectView = new clsVMProjectView();

            //Ensure that value is valid
            Exception e = null;
            // Reads the stored setting as a string, converts it to an int with 0 as the fallback,
            // and treats any nonzero result as true. For example "1" gives true, while "0" or text
            // that cannot be parsed gives false. TryClose writes the values back as "1" or "0".
            m_ViewModelProjectView.AdvancedView = PWUtil5.ToolFunctions.ToInt(clsRegistry.GetRegValueString(((IQuaneVelUIKernel)PWApp.PWPO).SystemInformation.KeySettings, typeof(clsVMMainCntQuaneVel).Name, "", "AdvancedView", "0"), 0, ref e) != 0;
            m_ViewModelProjectView.ReducedView = PWUtil5.ToolFunctions.ToInt(clsRegistry.GetRegValueString(((IQuaneVelUIKernel)PWApp.PWPO).SystemInformation.KeySettings, typeof(clsVMMainCntQuaneVel).Name, "", "ReducedView", "0"), 0, ref e) != 0;

            //Create commands
            CommandMessages = new clsCommand(CommandMessages_Action);
            // Each command wraps a private handler. Every handler traps its own exceptions and
            // reports them through PWDebug.ShowException, so a failing command does not propagate
            // into the binding.
            CommandToggleAdvancedView = new clsCommand(CommandToggleAdvancedView_Action);
            CommandToggleReducedView = new clsCommand(CommandToggleReducedView_Action);
            CommandProjectPopup = new clsCommand(CommandProjectPopup_Action);
            CommandProjectSelected = new clsCommand(CommandProjectSelected_Action);
            CommandWindowList = new clsCommand(CommandWindowList_Action);
            CommandToggleSelectMode = new clsCommand(CommandToggleSelectMode_Action);

            // Name changes update the project button label. Selection changes raised by the kernel
            // are mirrored into the tree by SOLRIREL_SetSelectedProjectNodeEvent.
            PWApp.SOLRIREL.Project.NameChangeEvent += Project_NameChangeEvent;
            PWApp.SOLRIREL.SetSelectedProjectNodeEvent += SOLRIREL_SetSelectedProjectNodeEvent;


            // The error handler's add and clear events only refresh ErrorsAvailable and
            // ErrorCountStr. The add handler can also open a details dialog for the new error.
            IQuaneVelErrorHandler errh = ((IQuaneVelKernel)((App)Application.Current).PWApp.SOLRIREL).ErrorHandler;
            errh.ClearEvent += ErrorHandler_ClearEvent;
            errh.AddEvent += ErrorHandler_AddEvent;

            //Username
            if (PWApp.PWUA.UserAuthenticationActive)
            {
                // The user name is shown only while user authentication is active. Otherwise the
                // string stays empty, so nothing appears in its place.
                UserRoleString = PWApp.PWUA.UserName;
            }
            else
            {
                UserRoleString = "";
            }

            //Retranslate all
            SetLanguage(((App)Application.Current).MainLanguage);
        }//ctor

        /// <summary>
        /// Command to show the message viewer
        /// </summary>
        public ICommand CommandMessages { get; private set; }

        /// <summary>
        /// Command to open the context popup menu of the project tree
        /// </summary>
        public ICommand CommandProjectPopup { get; private set; }

        /// <summary>
        /// Command to show the project tree
        /// </summary>
        public ICommand CommandProjectSelected { get; private set; }

        /// <summary>
        /// Command to toggle the project view advanced mode
        /// </summary>
        public ICommand CommandToggleAdvancedView { get; private set; }

        /// <summary>
        /// Command to toggle the project view reduced mode
        /// </summary>
        public ICommand CommandToggleReducedView { get; private set; }

        /// <summary>
        /// Command to toggle the multi-select mode.
        /// </summary>
        public ICommand CommandToggleSelectMode { get; private set; }

        /// <summary>
        /// Command to show the ui list
        /// </summary>
        public ICommand CommandWindowList { get; private set; }

        /// <summary>
        /// Returns the number of errors as text
        /// </summary>
        public String ErrorCountStr
        {
            get
            {
                string retVal = "";
                // Counts below 999 are shown as digits, for example 42 gives "42". A count of 999
                // or more is shown as "..." so the badge text stays short. The value is refreshed
                // through the error handler's add and clear events.
                if (((IQuaneVelKernel)PWApp.SOLRIREL).ErrorHandler.Collection.Count < 999)
                {
                    retVal = ((IQuaneVelKernel)PWApp.SOLRIREL).ErrorHandler.Collection.Count.ToString();
                }
                else
                {
                    retVal = "...";
                }
                return retVal;
            }
        }//ErrorCountStr

        /// <summary>
        /// Backing-Property for ErrorsAvailable
        /// </summary>
        public bool ErrorsAvailable
        {
            get
            {
                // Drives the error indicator. It becomes false again after the handler's
                // ClearEvent, because ErrorHandler_ClearEvent raises this property's change
                // notification.
                return ((IQuaneVelKernel)PWApp.SOLRIREL).ErrorHandler.Collection.Count > 0;
            }
        }//ErrorsAvailable

        /// <summary>
        /// Returns true if header should be visible
        /// </summary>
        public bool HeaderVisible
        {
            get
            {
                // True when a UI is displayed or a tree item is selected, but never while the
                // displayed UI is the window manager view model of the control attached in
                // SetMainCntCtrl, since the header is not shown over the docked manager.
                return ((m_UIViewmodel != null) || (m_SelectedProjectNodeItem != null)) && (m_UIViewmodel != m_MainCntCtrl.WindowManagerViewModel);
            }//get
        }//HeaderVisible

        /// <summary>
        /// Flag indicates if the project view is currently sorted
        /// </summary>
        public bool IsSorted
        {
            get
            {
                // Always returns false, whatever the state of the project view.
                return false;
            }
        }//IsSorted

        /// <summary>
        /// Returns the list of main actions
        /// </summary>
        public List<clsAction> MainActionList
        {
            get
            {
                return m_MainActionList;
            }//get
        }//MainActionList

        /// <summary>
        /// Returns the label of the project button
        /// </summary>
        public String ProjectLabel
        {
            // Written only by UpdateProjectLabel, which raises the change notification itself
            // after every assignment.
            get;
            private set;
        }//ProjectLabel

        /// <summary>
        /// Returns the currenbt progress value
        /// </summary>
        public float Progress
        {
            get
            {
                return m_Progress;
            }
            set
            {
                // An unchanged value does nothing at all, so repeated equal updates from
                // SetProgress raise no notifications.
                if (m_Progress != value)
                {
                    bool raisevisible = false;

                    // ProgressVisible only changes when the value crosses zero, so it is
                    // re-announced only when the old or the new value is 0 or less. For example, 0
                    // to 0.4 raises both notifications, 0.4 to 0.7 raises only Progress, and 0.7
                    // to 0 raises both.
                    if ((m_Progress <= 0) || (value <= 0))
                    {
                        raisevisible = true;
                    }

                    m_Progress = value;
                    this.OnPropertyChanged("Progress");

                    if (raisevisible)
                    {
                        this.OnPropertyChanged("ProgressVisible");
                    }
                }
            }//set
        }//Progress

        /// <summary>Indicates if the progress line is enabled</summary>
        public bool ProgressEnabled
        {
            get
            {
                return m_ProgressEnabled;
            }//get
            set
            {
                // The setter raises no change notification, so bindings do not see a new value
                // until something else refreshes them.
                m_ProgressEnabled = value;
            }//set
        }//ProgressEnabled

        /// <summary>
        /// Indicates if the progress line should be visible
        /// </summary>
        public Visibility ProgressVisible
        {
            get
            {
                Visibility retVal = Visibility.Collapsed;

                // Any positive average makes the line visible. A value of 0 or a negative value
                // keeps it collapsed.
                if (m_Progress > 0)
                {
                    retVal = Visibility.Visible;
                }

                return retVal;
            }//get
        }//ProgressVisible

        /// <summary>
        /// Returns the list of project actions
        /// </summary>
        public List<clsAction> ProjectActionList
        {
            get
            {
                return m_ProjectActionList;
            }//get
            set
            {
                // Replacing the list re-announces it so the project toolbar rebinds. The new list
                // is not translated here, because SetLanguage only translates the list that is
                // current when it runs.
                m_ProjectActionList = value;
                this.OnPropertyChanged("ProjectActionList");
            }//set
        }//ProjectActionList

        /// <summary>Returns the project view viewmodel</summary>
        public clsVMProjectView ProjectView
        {
            get
            {
                return m_ViewModelProjectView;
            }
        }//ProjectView

        /// <summary>Gets and sets the selected projectnode item</summary>
        public clsVMNodeItem SelectedProjectNodeItem
        {
            get
            {
                return m_SelectedProjectNodeItem;
            }//get
            set
            {
                // Binding writes come from the user's click in the tree. They therefore switch the
                // displayed UI (updateui true) and push the selection to the kernel
                // (updatepwselection true), without forcing the tree item's IsSelected or
                // expanding its parents.
                this.SetSelectedProjectNodeItem(value, true, false, true);
            }//set
        }//SelectedProjectNodeItem

        /// <summary>
        /// Returns the number of processes in this multidocumentinterface
        /// </summary>
        public int UICount
        {
            get
            {
                int retVal = 0;

                // m_WindowList stays null until SetMainCntCtrl has run, so the count reads 0
                // before then.
                if (m_WindowList != null)
                {
                    retVal = m_WindowList.Count;
                }

                return retVal;
            }//get
        }//UICount

        /// <summary>
        /// Returns the hashkey of the userinterface, which is shown currently
        /// </summary>
        public string UIHashkey
        {
            get
            {
                string retVal = "";
                // Takes the lock so that a concurrent setter cannot swap the view model between
                // the null check and the Hashkey read.
                lock (m_LockObject)
                {
                    if (m_UIViewmodel != null)
                    {
                        retVal = m_UIViewmodel.Hashkey;
                    }
                }
                return retVal;
            }//get
        }//UIHashkey

        /// <summary>
        /// Gets and sets the viewmodel indicates which is shown in the userinterface currently
        /// </summary>
        public clsVMBaseUI UIViewmodel
        {
            get
            {
                return m_UIViewmodel;
            }//get
            private set
            {
                // Setting the same instance again does nothing. This avoids disposing the view
                // model that is still on screen and avoids repeating the notifications.
                if (m_UIViewmodel != value)
                {
                    lock (m_LockObject)
                    {
                        if (m_UIViewmodel != null)
                        {
                            //Dispose and remove if the uiviewmodel isnt in session list   
                            bool dispose = true;
                            // A replaced view model that is still in the shared window list stays
                            // alive, because it remains reachable as a window. Only one that is
                            // absent from the list is disposed here.
                            foreach (clsVMBaseUI vm in m_WindowList)
                            {
                                if (vm == m_UIViewmodel)
                                {
                                    dispose = false;
                                    break;
                                }
                            }

                            //Dispose if not in session list
                            if (dispose)
                            {
                                m_UIViewmodel.Dispose();
                            }
                        }

                        m_UIViewmodel = value;

                        //Set currentui                        
                        ((TorneRo.App)Application.Current).SetCurrentUi(m_UIViewmodel);
                    }

                    // The notifications are raised after the lock is released. HeaderVisible and
                    // UIHashkey both derive from m_UIViewmodel, so they change together with it.
                    this.OnPropertyChanged("UIViewmodel");
                    this.OnPropertyChanged("HeaderVisible");
                    this.OnPropertyChanged("UIHashkey");
                }
            }//set
        }//UIViewmodel

        /// <summary>Indicated ob der user authentifiziert ist</summary>
        public String UserRoleString
        {
            get;
            private set;
        }//UserRoleString

        /// <summary>
        /// Shows the mainwindow content
        /// </summary>
        public void ShowMainContent()
        {
            // When no startup UI is waiting for replay, the current selection is applied again
            // with forceset true, so the tree item is expanded and highlighted. updatepwselection
            // is false, so nothing is sent back to the kernel.
            if (m_StartupUiViewModel == null)
            {
                this.SetSelectedProjectNodeItem(this.SelectedProjectNodeItem, true, true, false);
            }

            //Show adddevice ctrl without editdevice ctrl if no device items in list
            if ((PWApp.DockedWindowView) && (((App)Application.Current).WindowList.Count == 0))
            {
                ((TorneRo.App)Application.Current).ShowUi("ADDDEVICE", typeof(QuaneVel.Controls.ctrlAddDeviceUI), ((IQuaneVelKernel)PWApp.SOLRIREL).SelectedProjectNode);
            }
        }//ShowMainContent

        /// <summary>
        /// Updates the main action list
        /// </summary>
        private void UpdateMainActionList()
        {
            // Starts from an empty list on every call, so calling this again replaces the whole
            // button set instead of appending duplicate buttons.
            m_MainActionList = new List <clsAction>();

            // The registry value defaults to "YES" and is compared without regard to case. "YES"
            // gives a single wizard button. Any other value gives an Open button, preceded by a
            // New Project action when the user is an administrator.
            if (((string)clsRegistry.GetRegValue(((IQuaneVelUIKernel)PWApp.PWPO).SystemInformation.KeySettings, "", "", "WizardButton", "YES")).ToString().ToUpper() == "YES")
            {
                m_MainActionList.Add(new clsActionNewProject("btWizard", "Home", "ImageButtonWizard", Action_Wizard, true));
            }
            else
            {
                if (PWApp.UserRoleFlag(JALREFEN.Enumerations.QuaneVelEnumUserRole.QuaneVelEnumUserRoleAdministrator))
                {
                    m_MainActionList.Add(new clsActionNewProject(null, true));
                }
                m_MainActionList.Add(new clsAction("btOpen", "Open project", "ImageButtonOpenProject", Action_Open));
            }

            // Saving is offered to the engineer role only. Action_Save then enables the individual
            // save entries per role.
            if (PWApp.UserRoleFlag(JALREFEN.Enumerations.QuaneVelEnumUserRole.QuaneVelEnumUserRoleEngineer))
            {
                m_MainActionList.Add(new clsAction("btSave", "Save project", "ImageButtonSaveProjectMain", Action_Save));
            }

            // A throwaway menu is filled only to find out whether any toolbar-type add-in menus
            // exist. The Addins button is added only when at least one is present, and
            // Action_Addins later builds its own fresh menu.
            ContextMenu tmp = new ContextMenu();
            this.AddAddinMenus(tmp.Items, JALREFEN.Enumerations.QuaneVelEnumMenuTyp.QuaneVelEnumMenuTypToolbar);
            if (tmp.Items.Count > 0)
            {
                m_MainActionList.Add(new clsAction("btAddins", "Addins", "ImageButtonAddins", Action_Addins));
            }
            // Settings is always added, and it is always the last button in the list.
            m_MainActionList.Add(new clsAction("btSettings", "Settings", "ImageButtonSettings", Action_Settings));
            // Announces the newly created list, because the field itself was replaced.
            this.OnPropertyChanged("MainActionList");
        }//UpdateMainActionList

        /// <summary>
        /// Closes the userinterface
        /// </summary>
        /// <param name="hashkey"></param>
        /// <param name="viewmodel"></param>
        public void CloseUi(string hashkey, clsVMBaseUI viewmodel)
        {
            // A UI can be identified in two ways: by reference when viewmodel is given, or by
            // hashkey when viewmodel is null. Only the currently displayed UI is cleared. A
            // request for any other UI leaves the display unchanged.
            lock (m_LockObject)
            {
                //Check if valid hashkey
                if (viewmodel == null)
                {
                    // Clearing goes through the UIViewmodel setter, which disposes the UI unless
                    // the window list still holds it. The setter takes m_LockObject again, which
                    // works because the lock is re-entrant on the same thread.
                    if ((UIViewmodel != null) && (UIViewmodel.Hashkey == hashkey))
                    {
                        //Remove
                        m_MainCntCtrl.ShowUi(null);
                        UIViewmodel = null;
                    }
                }
                else
                {
                    if (UIViewmodel == viewmodel)
                    {
                        //Remove
                        m_MainCntCtrl.ShowUi(null);
                        UIViewmodel = null;
                    }
                }
            }
        }//CloseUi

        /// <summary>
        /// Action to hide the maincontent
        /// </summary>
        public override void HideMainCnt()
        {
            // Multi-select mode is switched off whenever the main content is hidden, so it does
            // not carry over when the content is shown again.
            base.HideMainCnt();
            m_ViewModelProjectView.IsSelectModeActive = false;
        }//HideMainCnt

        /// <summary>
        /// Translates the content of the mainmenu part
        /// </summary>
        /// <param name="language"></param>
        public override void SetLanguage(Language language)
        {
            // The base content is translated first, then both action lists under CLNGSECTION. The
            // internal texts come next, because UpdateDiagnosisButton and UpdateProjectLabel read
            // those fields.
            base.SetLanguage(language);

            foreach (clsAction act in m_ProjectActionList)
            {
                act.SetLanguage(language, CLNGSECTION);
            }

            foreach (clsAction act in m_MainActionList)
            {
                act.SetLanguage(language, CLNGSECTION);
            }

            //Internal texts
            m_ProjectText = language.GetString(CLNGSECTION, "lblProject", CDEF_PROJECTTEXT);
            // Each lookup falls back to its constant when the language has no entry, so the
            // diagnosis captions are never empty.
            m_DiagnosisActiveText = language.GetString(CLNGSECTION, "lblDiagnosisActive", CDEF_DIAGNOSIS_ACTIVE);
            m_DiagnosisNotActiveText = language.GetString(CLNGSECTION, "lblDiagnosisNotActive", CDEF_DIAGNOSIS_NOTACTIVE);

            // Reapplies the caption, because the translated text may differ from the one currently
            // shown.
            UpdateDiagnosisButton();
            // Re-evaluated so that the untitled-project caption switches language when no project
            // name is set.
            UpdateProjectLabel();
        }//SetLanguage

        /// <summary>
        /// Indicates that the maincntctrl has been set
        /// </summary>
        /// <param name="maincntctrl"></param>
        public override void SetMainCntCtrl(ctrlMainCnt maincntctrl)
        {
            // Throws InvalidCastException if the control passed in is not a ctrlMainCntQuaneVel.
            m_MainCntCtrl = (ctrlMainCntQuaneVel)maincntctrl;

            //Take headerviewmodel
            m_ViewModelWindowHeader = m_MainCntCtrl.ctrlWindowHeader.ViewModel;

            //Take windowlist
            m_WindowList = ((TorneRo.App)Application.Current).WindowList;
            // Removals from the shared list are watched so that a displayed UI whose window closes
            // is replaced, and UICount is refreshed on every change.
            m_WindowList.CollectionChanged += WindowList_CollectionChanged;
            // Announced once here, because m_WindowList has only just been assigned and UICount
            // read 0 until now.
            this.OnPropertyChanged("UICount");

            //Show the windowmanager
            if (PWApp.DockedWindowView)
            {
                // In docked mode the window manager hosts the window list. It is displayed
                // immediately only when the list already contains windows.
                m_MainCntCtrl.OpenWindowManager(m_WindowList);

                if (m_WindowList.Count > 0)
                {
                    m_MainCntCtrl.ShowUi(m_MainCntCtrl.WindowManagerViewModel);
                    this.UIViewmodel = m_MainCntCtrl.WindowManagerViewModel;
                }
            }
            
            // m_Loaded is set before the startup UI is replayed, so that ShowUi takes its display
            // path instead of storing the view model again.
            m_Loaded = true;
            base.SetMainCntCtrl(maincntctrl);
            
            //Take startupui
            if (m_StartupUiViewModel != null)
            {
                // The fields are copied into locals and cleared before ShowUi is called, so the
                // startup UI is replayed only once and later calls to ShowMainContent do not treat
                // it as pending.
                clsVMBaseUI ui = m_StartupUiViewModel;
                IQuaneVelProjectNode projectnode = m_StartupProjectNode;
                m_StartupUiViewModel = null;
                m_StartupProjectNode = null;

                // Displays the UI that was requested before loading, using the project node that
                // was stored with it.
                this.ShowUi(ui, projectnode);
            }
            else
            {
                //Presetting of projecttree selection
                this.SetSelectedProjectNodeItem(this.SelectedProjectNodeItem, true, true, false, true);
            }
            
        }//SetMainCntCtrl

        /// <summary>Action to set the progress</summary>
        public override void SetProgress(IQuaneVelDescriptor desc, float progress)
        {
            clsVMNodeItem item = null;
            float sum = 0;

            // The per-descriptor table is locked because progress may be reported from several
            // callers. The average is computed inside the same lock so that it matches the table.
            lock (m_ProgressList)
            {
                // A value of 0 or less ends a descriptor's progress, so its entry is removed. A
                // positive value adds the entry or overwrites it.
                if (progress <= 0)
                {
                    if (m_ProgressList.ContainsKey(desc.Id))
                    {
                        m_ProgressList.Remove(desc.Id);
                    }
                }
                else
                {
                    m_ProgressList[desc.Id] = progress;
                }

                if (m_ProgressList.Count > 0)
                {
                    foreach(KeyValuePair<string, float> kv in m_ProgressList)
                    {
                        sum += kv.Value;
                    }

                    // Plain mean over the running entries. For example, 0.2 and 0.6 give 0.4. When
                    // the last entry is removed, sum stays 0 and the progress line collapses.
                    sum = sum / m_ProgressList.Count;
                }
            }
            
            // A device descriptor updates its own tree item, looked up by id. Progress from any
            // other descriptor is shown on the currently selected item.
            if ((desc != null) && (desc.ObjectTyp == JALREFEN.Enumerations.QuaneVelEnumObjectTyp.QuaneVelEnumObjectTypDevice))
            {
                item = m_ViewModelProjectView.GetItemByProjectnodeId(desc.Id);
            }
            else
            {
                item = this.SelectedProjectNodeItem;
            }

            if(item != null)
            {
                // The tree item receives the raw value for this descriptor, while the shared line
                // below receives the average over all descriptors.
                item.Progress = progress;
            }

            this.Progress = sum;
        }//SetProgress

        /// <summary>
        /// Sets the selected projectnodeitem
        /// </summary>
        /// <param name="item"></param>
        /// <param name="updateui"></param>
        /// <param name="forceset"></param>
        /// <param name="updatepwselection"></param>
        /// <param name="initialcall"></param>
        public void SetSelectedProjectNodeItem(clsVMNodeItem item, bool updateui, bool forceset = false, bool updatepwselection = true, bool initialcall = false)
        {
            // Does nothing until SetMainCntCtrl has taken the header view model, so a selection
            // made before loading is not applied at that point.
            if (m_ViewModelWindowHeader != null)
            {
                bool alreadyset = false;
                // Tests and sets the re-entrancy flag in a single locked step, so that only the
                // outermost call does the work.
                lock (m_LockObject)
                {
                    alreadyset = this.m_SetSelectedProjectNodeBlocked;
                    if (!alreadyset)
                    {
                        this.m_SetSelectedProjectNodeBlocked = true;
                    }
                }

                if (!alreadyset)
                {
                    try
                    {
                        //If item is null unselect the previous selected
                        if ((item == null) && (m_SelectedProjectNodeItem != null))
                        {
                            // A null item clears the highlight of the previous item. A non-null
                            // item is highlighted only when forceset is true.
                            m_SelectedProjectNodeItem.IsSelected = false;
                        }

                        //Store locally
                        m_SelectedProjectNodeItem = item;

                        //Force to set ui item
                        if (forceset && m_SelectedProjectNodeItem != null)
                        {
                            // Parents are expanded first so that the forced selection is visible
                            // in the tree.
                            m_ViewModelProjectView.ExpandParents(m_SelectedProjectNodeItem);
                            m_SelectedProjectNodeItem.IsSelected = true;
                        }

                        //Set ui header item
                        m_ViewModelWindowHeader.NodeItem = item;

                        //Update ui
                        if (updateui)
                        {
                            // The UI switch is skipped in two cases: when the foreground add-in UI
                            // is on screen, and when the displayed UI's Source is already the node
                            // of the new item. This prevents a reselection from tearing down the
                            // view the user is already looking at.
                            if (UIViewmodel is clsVMQuaneVelUI)
                            {
                                clsVMQuaneVelUI uivm = (clsVMQuaneVelUI)UIViewmodel;

                                if (uivm == m_ForegroundUiViewModel)
                                {
                                    updateui = false;
                                }
                                else if ((item != null) && (uivm.Source != null) && (item.ProjectNode == uivm.Source))
                                {
                                    updateui = false;
                                }
                            }                            
                        }

                        if (updateui)
                        {
                            Exception error = null;
                            // Starts from the current UI. If no branch below chooses another, the
                            // setter receives the same instance and does nothing.
                            clsVMBaseUI changeuivm = UIViewmodel;

                            try
                            {
                                lock (m_LockObject)
                                {
                                    // While the window manager exists it is always the thing
                                    // shown. The node-specific choice below is made only when it
                                    // does not exist.
                                    if (m_MainCntCtrl.WindowManagerViewModel != null)
                                    {
                                        //Show windowmanager
                                        m_MainCntCtrl.ShowUi(m_MainCntCtrl.WindowManagerViewModel);
                                        changeuivm = m_MainCntCtrl.WindowManagerViewModel;
                                    }
                                    else
                                    {
                                        IQuaneVelProjectNode node = null;
                                        ObservableCollection<clsVMBaseUI> uilist = null;
                                        // The candidate windows are chosen as follows: those
                                        // filtered for the item's node, or on the initial call
                                        // with no item the list from GetFilteredWindowList(null,
                                        // true), or otherwise an empty list.
                                        if (item != null)
                                        {
                                            node = item.ProjectNode;
                                            uilist = ((App)Application.Current).GetFilteredWindowList(node, false);
                                        }
                                        else if (initialcall)
                                        {
                                            uilist = ((App)Application.Current).GetFilteredWindowList(null, true);
                                        }
                                        else
                                        {
                                            uilist = new ObservableCollection<clsVMBaseUI>();
                                        }

                                        // A single window is shown directly. On the initial call
                                        // the first of several windows is shown as well, instead
                                        // of the window list.
                                        if ((uilist.Count == 1) || ((initialcall) && (uilist.Count > 1)))
                                        {
                                            //Normal case
                                            changeuivm = uilist[0];

                                            //Update ui
                                            m_MainCntCtrl.ShowUi(changeuivm);
                                        }
                                        else if (uilist.Count > 1)
                                        {
                                            //Set windowlist
                                            clsVMWindowListUI windowlistUivm = m_UIViewmodel as clsVMWindowListUI;
                                            bool newlist = false;

                                            if (windowlistUivm == null)
                                            {
                                                //Create new ctrl and viewmodel
                                                windowlistUivm = new clsVMWindowListUI();
                                                newlist = true;
                                            }

                                            //Set parameter
                                            windowlistUivm.SetSelectedProjectNodeFilter(node);

                                            if (newlist)
                                            {
                                                m_MainCntCtrl.ShowUi(windowlistUivm);
                                                changeuivm = windowlistUivm;
                                            }
                                        }
                                        else if (!(m_UIViewmodel is clsVMAddDeviceUI))
                                        {
                                            if (PWApp.UserRoleFlag(JALREFEN.Enumerations.QuaneVelEnumUserRole.QuaneVelEnumUserRoleEngineer) && (!((App)Application.Current).CloseUIsAndReturnToHomeScreen))
                                            {
                                                //Show adddevice ctrl without editdevice ctrl if no device items in list
                                                clsVMAddDeviceUI uivm = ((TorneRo.App)Application.Current).ShowUi("ADDDEVICE", typeof(QuaneVel.Controls.ctrlAddDeviceUI), ((IQuaneVelKernel)PWApp.SOLRIREL).SelectedProjectNode) as clsVMAddDeviceUI;
                                                // The add-device UI is targeted at the selected
                                                // node, which stays null when no item is given.
                                                uivm.SetProjectNode(node);
                                                changeuivm = uivm;
                                                m_MainCntCtrl.ShowUi(changeuivm);
                                            }
                                        }
                                        else if (m_UIViewmodel is clsVMAddDeviceUI)
                                        {
                                            //Existing adddevice
                                            clsVMAddDeviceUI uivm = (clsVMAddDeviceUI)m_UIViewmodel;
                                            uivm.SetProjectNode(node);
                                            changeuivm = uivm;
                                        }

                                        //Save foreground uiviewmodel
                                        if (initialcall)
                                        {
                                            // Only an add-in UI chosen on the initial call becomes
                                            // the foreground UI that later reselections leave in
                                            // place.
                                            clsVMQuaneVelUI pacuiviewmodel = changeuivm as clsVMQuaneVelUI;
                                            if ((pacuiviewmodel != null) && (pacuiviewmodel.Source is IQuaneVelAddinKernel))
                                            {
                                                m_ForegroundUiViewModel = pacuiviewmodel;
                                            }
                                        }

                                    }
                                }
                            }
                            catch (Exception locerror)
                            {
                                // A failure while choosing or showing a UI is caught and reported
                                // in a message. UIViewmodel and the header then keep their
                                // previous values.
                                error = locerror;
                            }

                            if (error != null)
                            {
                                clsQuaneVelHelpers.ShowErrorMessage(PWApp.PWPO, "ShowUi Error", error);                                
                            }
                            else
                            {
                                // Goes through the setter, so a replaced UI is disposed when it is
                                // not in the window list.
                                this.UIViewmodel = changeuivm;

                                if (changeuivm != null)
                                {
                                    m_ViewModelWindowHeader.SetUIViewModel(changeuivm);
                                }
                                else
                                {
                                    m_ViewModelWindowHeader.SetUIViewModel(null);
                                }

                            }
                        }

                        //Trigger perfws projecttree selection
                        if (updatepwselection)
                        {
                            // The kernel is told about the new node, or about null when there is
                            // no selection. The End call waits for the Begin call whenever a
                            // result is returned.
                            IQuaneVelProjectNode node = null;
                            if (m_SelectedProjectNodeItem != null)
                            {
                                node = m_SelectedProjectNodeItem.ProjectNode;
                            }

                            IAsyncResult ar = PWApp.SOLRIREL.BeginSetSelectedProjectNode(clsGuid.GetGuid(false), node, null, null);
                            if (ar != null)
                            {
                                PWApp.SOLRIREL.EndSetSelectedProjectNode(ar);
                            }
                        }
                                                
                        // Raised even when no UI changed, because the selection itself and the
                        // header's visibility may have changed.
                        this.OnPropertyChanged("SelectedProjectNodeItem");
                        this.OnPropertyChanged("HeaderVisible");
                    }
                    catch (Exception error)
                    {
                        throw error;
                    }
                    finally
                    {
                        lock (m_LockObject)
                        {
                            // Cleared in finally, so an exception cannot leave every later
                            // selection blocked.
                            this.m_SetSelectedProjectNodeBlocked = false;
                        }
                    }
                }
            }            
        }//SetSelectedProjectNodeItem

        /// <summary>
        /// Shows the default ui of the item
        /// </summary>
        /// <param name="item"></param>
        public void ShowDefaultUI(clsVMNodeItem item)
        {
            // Dereferences item.ProjectNode, so a null item cannot be passed. The kernel opens the
            // node's default user-interface type.
            PWApp.PWPO.Action.DoProjectNodeAction(clsGuid.GetGuid(false), item.ProjectNode, QuaneVelEnumUserinterfaceType.QuaneVelEnumUserinterfaceTypeDefaultUi, "");
        }//ShowDefaultUI

        /// <summary>
        /// Shows a userinterface
        /// </summary>
        /// <param name="uiviewmodel"></param>
        /// <param name="projectnode"></param>
        public void ShowUi(clsVMBaseUI uiviewmodel, IQuaneVelProjectNode projectnode = null)
        {
            // Before loading, the request is only stored for SetMainCntCtrl to replay. The only
            // other thing recorded is whether the UI is an add-in UI for the foreground check.
            if (!m_Loaded)
            {
                //Save startupinfo
                m_StartupUiViewModel = uiviewmodel;
                m_StartupProjectNode = projectnode;

                //Save reference to addinui
                clsVMQuaneVelUI pacuiviewmodel = uiviewmodel as clsVMQuaneVelUI;
                if ((pacuiviewmodel != null) && (pacuiviewmodel.Source is IQuaneVelAddinKernel))
                {
                    m_ForegroundUiViewModel = pacuiviewmodel;
                }
            }
            else 
            {
                clsVMNodeItem projectnodeitem = null;

                //Take projectnode
                clsVMQuaneVelUI pwuiviewmodel = uiviewmodel as clsVMQuaneVelUI;
                // When no node is passed, the node is taken from the UI's Source, provided the
                // Source is a project node.
                if ((projectnode == null) && (pwuiviewmodel != null))
                {
                    projectnode = pwuiviewmodel.Source as IQuaneVelProjectNode;
                }

                //Set selected projectnode id
                IAsyncResult ar = PWApp.SOLRIREL.BeginSetSelectedProjectNode(clsGuid.GetGuid(false), projectnode, null, null);//Asynchron
                // The kernel's selection is updated before the UI is shown. The End call is made
                // only when Begin returned a result.
                if (ar != null)
                {
                    PWApp.SOLRIREL.EndSetSelectedProjectNode(ar);
                }

                //Ensure that not a startup ui is in use
                if ((UIViewmodel != null) && (UIViewmodel != uiviewmodel) && (!UIViewmodel.AddToWindowList) && (m_MainCntCtrl.WindowManagerViewModel != UIViewmodel))
                {
                    //Close current ui
                    string hashkey = UIViewmodel.Hashkey;
                    ((TorneRo.App)Application.Current).CloseUI(hashkey);
                }

                //Save foreground flag
                if (pwuiviewmodel != null)
                {
                    // Only UIs of type clsVMQuaneVelUI change the foreground setting. An add-in
                    // source sets it, any other source clears it, and other UI types leave it
                    // unchanged.
                    if (pwuiviewmodel.Source is IQuaneVelAddinKernel)
                    {
                        m_ForegroundUiViewModel = pwuiviewmodel;
                    }
                    else
                    {
                        m_ForegroundUiViewModel = null;
                    }
                }

                // UIs that belong in the window list, and the add-device UI, are docked into the
                // window manager when one exists. Every other UI replaces the displayed content
                // directly.
                lock (m_LockObject)
                {
                    //Show windowmanager if exists, else show single ui
                    if ((uiviewmodel.AddToWindowList) || (uiviewmodel is clsVMAddDeviceUI))
                    {
                        if(m_MainCntCtrl.WindowManagerViewModel != null)
                        {
                            // The manager is brought forward only when it is not already
                            // displayed. The requested window is then docked into it.
                            if (UIViewmodel != m_MainCntCtrl.WindowManagerViewModel)
                            {
                                //Show
                                m_MainCntCtrl.ShowUi(m_MainCntCtrl.WindowManagerViewModel);
                                this.UIViewmodel = m_MainCntCtrl.WindowManagerViewModel;
                            }

                            ((ctrlWindowDockManager)m_MainCntCtrl.WindowManagerViewModel.UI).ShowWindow(uiviewmodel);
                        }
                        else
                        {
                            //Show
                            m_MainCntCtrl.ShowUi(uiviewmodel);
                            // Without a window manager, a window-list UI is displayed on its own
                            // like any other UI.
                            this.UIViewmodel = uiviewmodel;
                        }
                    }
                    else
                    {
                        //Show
                        m_MainCntCtrl.ShowUi(uiviewmodel);
                        this.UIViewmodel = uiviewmodel;
                    }
                }                

                //Sync projecttree selection
                if (projectnode == null)
                {
                    // Without an explicit node, the tree item is found from the UI's Source id,
                    // and only when that Source is a project node.
                    if ((uiviewmodel is clsVMQuaneVelUI) && (((clsVMQuaneVelUI)uiviewmodel).Source is IQuaneVelProjectNode))
                    {
                        projectnodeitem = m_ViewModelProjectView.GetItemByProjectnodeId(((clsVMQuaneVelUI)uiviewmodel).Source.Id);                       
                    }
                }
                else
                {
                    projectnodeitem = m_ViewModelProjectView.GetItemByProjectnodeId(projectnode.Id);
                }
                // The tree is brought in line with updateui false, so the UI chosen here is not
                // replaced, and with updatepwselection false, because the kernel was already
                // updated above.
                if (projectnodeitem != m_SelectedProjectNodeItem)
                {
                    //Selected node has changed
                    this.SetSelectedProjectNodeItem(projectnodeitem, false, true, false);
                }

                //Set header
                if ((m_MainCntCtrl.WindowManagerViewModel != null) && (uiviewmodel != null) && (uiviewmodel.AddToWindowList))
                {
                    // A docked window-list UI is framed by the window manager, so the header is
                    // cleared. Any other UI is shown in the header.
                    m_ViewModelWindowHeader.SetUIViewModel(null);
                }
                else
                {
                    m_ViewModelWindowHeader.SetUIViewModel(uiviewmodel);
                }
            }//if(!m_Loaded)...else...
        }//ShowUi

        /// <summary>
        /// Tries to close the maincontent
        /// </summary>
        /// <returns></returns>
        public override bool TryClose()
        {
            // Saves both project-view flags as "1" or "0", which is the form the constructor reads
            // back.
            clsRegistry.SetRegValue(((IQuaneVelUIKernel)PWApp.PWPO).SystemInformation.KeySettings, typeof(clsVMMainCntQuaneVel).Name, "", "AdvancedView", (m_ViewModelProjectView.AdvancedView ? "1" : "0"));
            clsRegistry.SetRegValue(((IQuaneVelUIKernel)PWApp.PWPO).SystemInformation.KeySettings, typeof(clsVMMainCntQuaneVel).Name, "", "ReducedView", (m_ViewModelProjectView.ReducedView ? "1" : "0"));

            //Close UI
            lock (m_LockObject)
            {
                // Clears the display through the setter, so the displayed UI is disposed unless it
                // is still in the window list, and only then lets the base class decide on
                // closing.
                m_MainCntCtrl.ShowUi(null);
                UIViewmodel = null;
            }

            return base.TryClose();
        }//TryClose

        /// <summary>Action to update the diagnosis button</summary>
        private void UpdateDiagnosisButton()
        {
            // Both the image and the caption follow the kernel's diagnosis flag, using the
            // translated texts from SetLanguage.
            if (((IQuaneVelKernel)PWApp.SOLRIREL).Diagnosis.Active)
            {
                m_DiagnosisAction.ImageName = "ImageButtonDiagnoseActive";
                m_DiagnosisAction.Caption = m_DiagnosisActiveText;
            }
            else
            {
                m_DiagnosisAction.ImageName = "ImageButtonDiagnose";
                m_DiagnosisAction.Caption = m_DiagnosisNotActiveText;
            }
        }//UpdateDiagnosisButton

        /// <summary>
        /// Updates the project button label
        /// </summary>
        private void UpdateProjectLabel()
        {
            // Without a name the translated project caption is shown. With a name, the directory
            // and extension are stripped and only the bare file name is shown.
            if (String.IsNullOrEmpty(m_ProjectName))
            {
                this.ProjectLabel = m_ProjectText;
            }
            else
            {
                this.ProjectLabel = Path.GetFileNameWithoutExtension(m_ProjectName);
            }

            this.OnPropertyChanged("ProjectLabel");
        }//UpdateProjectLabel

        /// <summary>
        /// Action to show the addin menu
        /// </summary>
        /// <param name="action"></param>
        /// <param name="parameter"></param>
        private void Action_Addins(clsAction action, object parameter)
        {
            try
            {
                PWDebug.TraceIn();
                // The command parameter is the element the menu is anchored to. Any parameter that
                // is not a UIElement makes the click do nothing.
                UIElement uiElement = parameter as UIElement;

                if (uiElement != null)
                {
                    ContextMenu menu = new ContextMenu();
                    this.AddAddinMenus(menu.Items, JALREFEN.Enumerations.QuaneVelEnumMenuTyp.QuaneVelEnumMenuTypToolbar);
                    // The menu is rebuilt on every click, so it reflects the add-ins present at
                    // that moment. An empty result shows a message instead.
                    if (menu.Items.Count > 0)
                    {
                        menu.PlacementTarget = uiElement;
                        menu.IsOpen = true;
                    }
                    else
                    {
                        ((App)Application.Current).MessageBox("No addin menus available.");
                    }

                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//Action_Addins

        /// <summary>
        /// Action to execute diagnosis
        /// </summary>
        /// <param name="action"></param>
        /// <param name="parameter"></param>
        private void Action_Diagnosis(clsAction action, object parameter)
        {
            try
            {
                PWDebug.TraceIn();
                ContextMenu menu = new ContextMenu();

                //Cancel item
                if (((IQuaneVelKernel)PWApp.SOLRIREL).Diagnosis.Active)
                {
                    // Offered only while diagnosis is active. Choosing it asks the kernel to
                    // cancel the diagnosis update.
                    Action<clsAction> onaction = delegate (clsAction cbaction)
                      {
                          ((IQuaneVelKernel)PWApp.SOLRIREL).Diagnosis.BeginCancelDiagnosisUpdate(clsGuid.GetGuid(false), null, null);
                      };
                    clsAction cancel = new clsAction("Stop cyclic read", onaction);
                    menu.Items.Add(cancel.GetMenuItem(true));
                }

                //Addins based menu
                this.AddAddinMenus(menu.Items, JALREFEN.Enumerations.QuaneVelEnumMenuTyp.QuaneVelEnumMenuTypDiagnosis);

                // With no entries a message is shown. With exactly one entry its command is run at
                // once with the same parameter and no menu appears. With more entries the menu
                // opens at the anchor element.
                if (menu.Items.Count == 0)
                {
                    ((App)Application.Current).MessageBox("No diagnosis function available.");
                }
                else if (menu.Items.Count == 1)
                {
                    ((MenuItem)menu.Items[0]).Command.Execute(parameter);
                }
                else
                {
                    //Show menu
                    UIElement uiElement = parameter as UIElement;
                    if (uiElement != null)
                    {
                        //Set placementtarget
                        menu.PlacementTarget = uiElement;

                        //Set open
                        menu.IsOpen = true;
                    }
                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//Action_Diagnosis

        /// <summary>
        /// Action to show startup wizard
        /// </summary>
        /// <param name="action"></param>
        private void Action_Wizard(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();
                String lastprojectname = "";
                // Only a clsActionNewProject carries the last project name. Any other action opens
                // the wizard with an empty name.
                if (action is clsActionNewProject)
                {
                    lastprojectname = ((clsActionNewProject)action).LastProjectName;
                }

                App app = ((App)Application.Current);
                // The wizard is opened over the main window's content.
                app.ShowStartupWizard(app.VMMainWnd.MainContent, lastprojectname);

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//Action_Wizard

        /// <summary>
        /// Action to open a project
        /// </summary>
        /// <param name="action"></param>
        private void Action_Open(clsAction action, object parameter)
        {
            try
            {
                PWDebug.TraceIn();
                UIElement uiElement = parameter as UIElement;

                if (uiElement != null)
                {
                    ContextMenu menu = new ContextMenu();
                    Language lang = ((App)Application.Current).MainLanguage;

                    //Menuitem open project
                    clsAction act = new clsActionOpenProject(null);                    
                    // Every entry is translated in the same language section as the toolbar
                    // buttons.
                    act.SetLanguage(lang, CLNGSECTION);
                    menu.Items.Add(act.GetMenuItem());

                    //Menuitem open template
                    act = new clsAction("btTemplateOpen", "Open template", "", Action_OpenTemplate, true);
                    act.SetLanguage(lang, CLNGSECTION);
                    menu.Items.Add(act.GetMenuItem(true));

                    //Addins based menu
                    this.AddAddinMenus(menu.Items, JALREFEN.Enumerations.QuaneVelEnumMenuTyp.QuaneVelEnumMenuTypProjectOpen);

                    //Show recent projectfile
                    if (((App)Application.Current).RecentFileList.Count > 0)
                    {
                        menu.Items.Add(new Separator());

                        // At most five recent files are listed, numbered from 1 with the number as
                        // a prefix. The loop runs from 1, so the list index is i - 1. For example,
                        // eight recent files give entries 1 to 5.
                        int maxvisibleentries = 5;
                        for (int i = 1; i <= ((App)Application.Current).RecentFileList.Count; i++)
                        {
                            if (i > maxvisibleentries)
                            {
                                break;
                            }
                            else
                            {
                                menu.Items.Add(new
                                    clsActionOpenFile(((App)Application.Current).RecentFileList[i - 1].Filename, i.ToString() + " ", null).GetMenuItem());
                            }
                        }
                    }
                    
                    //Set placementtarget
                    menu.PlacementTarget = uiElement;

                    //Set open
                    menu.IsOpen = true;
                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//Action_Open

        /// <summary>
        /// Action to save a project
        /// </summary>
        /// <param name="action"></param>
        /// <param name="parameter"></param>
        private void Action_Save(clsAction action, object parameter)
        {
            try
            {
                PWDebug.TraceIn();
                UIElement uiElement = parameter as UIElement;

                if (uiElement != null)
                {
                    //ContextMenu to be shown
                    ContextMenu menu = new ContextMenu();
                    Language lang = ((App)Application.Current).MainLanguage;
                    clsAction act = null;                    

                    //Save project
                    act = new clsAction("btProjectSave", "Save", "", Action_SaveProject, PWApp.UserRoleFlag(QuaneVelEnumUserRole.QuaneVelEnumUserRoleAdministrator));
                    act.SetLanguage(lang, CLNGSECTION);
                    menu.Items.Add(act.GetMenuItem());

                    //Save project as
                    act = new clsAction("btProjectSaveAs", "Save as ...", "", Action_SaveAsProject, PWApp.UserRoleFlag(QuaneVelEnumUserRole.QuaneVelEnumUserRoleEngineer));
                    act.SetLanguage(lang, CLNGSECTION);
                    menu.Items.Add(act.GetMenuItem());

                    //Save project as template
                    act = new clsAction("btTemplateSaveAs", "Save as template ...", "", Action_SaveAsTemplate, PWApp.UserRoleFlag(QuaneVelEnumUserRole.QuaneVelEnumUserRoleEngineer));
                    act.SetLanguage(lang, CLNGSECTION);
                    menu.Items.Add(act.GetMenuItem());

                    //Set placementtarget
                    menu.PlacementTarget = uiElement;

                    //Set open
                    menu.IsOpen = true;
                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//Action_Save

        /// <summary>
        /// Action to show the setting menu
        /// </summary>
        /// <param name="action"></param>
        /// <param name="parameter"></param>
        private void Action_Settings(clsAction action, object parameter)
        {
            try
            {
                PWDebug.TraceIn();
                UIElement uiElement = parameter as UIElement;

                if (uiElement != null)
                {
                    //ContextMenu to be shown
                    ContextMenu menu = new ContextMenu();
                    Language lang = ((App)Application.Current).MainLanguage;
                    clsAction act = null;

                    //Colormode
                    if (PWApp.ProgramParameterRepresentationMode == enumRepresentation.Light)
                    {
                        act = new clsAction("btLightMode", "Lightmode", "", Action_ColorMode, true);
                    }
                    else
                    {
                        act = new clsAction("btDarkMode", "Darkmode", "", Action_ColorMode, true);
                    }
                    act.SetLanguage(lang, CLNGSECTION);
                    menu.Items.Add(act.GetMenuItem());

                    //Windowmanager mode
                    if (PWApp.DockedWindowView)
                    {
                        act = new clsAction("btSingleWindowMode", "Single window mode", "", Action_Windowmanager, true);
                    }
                    else
                    {
                        act = new clsAction("btTabbedWindowMode", "Tabbed window mode", "", Action_Windowmanager, true);
                    }
                    act.SetLanguage(lang, CLNGSECTION);
                    menu.Items.Add(act.GetMenuItem());

                    //Option-Dialog
                    act = new clsAction("btOptions", "Options", "", Action_Options, true);
                    act.SetLanguage(lang, CLNGSECTION);
                    menu.Items.Add(act.GetMenuItem());

                    // Add-in administration and user administration are offered only to the
                    // maintenance role.
                    if (PWApp.UserRoleFlag(JALREFEN.Enumerations.QuaneVelEnumUserRole.QuaneVelEnumUserRoleMaintainance))
                    {
                        //Addins
                        act = new clsAction("btAddinAdministration", "Add-Ins", "", Action_AddinOptions, true);

                        act.SetLanguage(lang, CLNGSECTION);
                        menu.Items.Add(act.GetMenuItem());

                        //User authentification
                        act = new clsAction("btUserAdministration", "User administration", "", Action_UserAdministration, true);

                        act.SetLanguage(lang, CLNGSECTION);
                        menu.Items.Add(act.GetMenuItem());
                    }

                    //Internal devicecatalogue admin
                    act = new clsAction("btDeviceCatalogueAdministration", "Device catalogue administration", "", Action_DeviceCatalogueAdmin, true);
                    act.SetLanguage(lang, CLNGSECTION);
                    menu.Items.Add(act.GetMenuItem());

                    //Addins based menu
                    this.AddAddinMenus(menu.Items, JALREFEN.Enumerations.QuaneVelEnumMenuTyp.QuaneVelEnumMenuTypSettings);

                    //Set placementtarget
                    menu.PlacementTarget = uiElement;

                    //Set open
                    menu.IsOpen = true;
                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//Action_Settings



        /// <summary>
        /// Action to toggle the window manager
        /// </summary>
        /// <param name="action"></param>
        private void Action_Windowmanager(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();
                // Flips the docked-view setting first, so the branches below act on the new mode.
                PWApp.DockedWindowView = !PWApp.DockedWindowView;
                if (!PWApp.DockedWindowView)
                {
                    // Leaving docked mode closes the window manager and reselects the current
                    // item, so its own UI is chosen again.
                    m_MainCntCtrl.CloseWindowManager();
                    this.SetSelectedProjectNodeItem(m_SelectedProjectNodeItem, true);
                }
                else
                {
                    //Hide all uis and open all uis in windowmanager
                    clsVMBaseUI viewmodel = m_MainCntCtrl.OpenWindowManager(m_WindowList);
                    IQuaneVelProjectNode node = null;
                    if (m_SelectedProjectNodeItem != null)
                    {
                        node = m_SelectedProjectNodeItem.ProjectNode;
                    }
                    ((TorneRo.App)Application.Current).ShowUi(viewmodel, node);
                    ((TorneRo.App)Application.Current).ShowUi("ADDDEVICE", typeof(QuaneVel.Controls.ctrlAddDeviceUI), ((IQuaneVelKernel)PWApp.SOLRIREL).SelectedProjectNode);
                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//Action_Windowmanager

        /// <summary>
        /// Action to show the dtm/addin administration dialog
        /// </summary>
        /// <param name="action"></param>
        private void Action_AddinOptions(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                QuaneVel.Windows.wpfAddinManager.FactoryShowDialog(System.Windows.Application.Current.MainWindow);
                // Add-ins may have been added or removed in the dialog, so the toolbar is rebuilt
                // to show or hide the Addins button.
                this.UpdateMainActionList();

                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//Action_AddinOptions

        /// <summary>
        /// Action to toggle the color mode
        /// </summary>
        /// <param name="action"></param>
        private void Action_ColorMode(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                // Any mode other than Dark becomes Dark, and Dark becomes Light.
                if (PWApp.ProgramParameterRepresentationMode == enumRepresentation.Dark)
                {
                    PWApp.ProgramParameterRepresentationMode = enumRepresentation.Light;
                }
                else
                {
                    PWApp.ProgramParameterRepresentationMode = enumRepresentation.Dark;
                }

                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//Action_ColorMode

        /// <summary>
        /// Action to show the dtm catalogue admin
        /// </summary>
        /// <param name="action"></param>
        private void Action_DeviceCatalogueAdmin(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                // Runs when the catalogue screen closes. If the add-device UI is displayed at that
                // moment, its data is reinitialised.
                Action onclosed = delegate ()
                {
                    //Update addevicectrl
                    if (m_UIViewmodel is clsVMAddDeviceUI)
                    {
                        ((clsVMAddDeviceUI)m_UIViewmodel).InitializeData(true);
                    }
                };

                ((App)Application.Current).ShowFullscreenUi(typeof(ctrlUIDeviceCatalogueAdmin), onclosed);

                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//Action_DeviceCatalogueAdmin

        /// <summary>
        /// Action to open a template
        /// </summary> 
        /// <param name="action"></param>
        private void Action_OpenTemplate(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                // Passes an empty name with the full save mode.
                PWApp.SOLRIRELAction.BeginOpenTemplate(clsGuid.GetGuid(false), "", QuaneVelEnumSaveMode.QuaneVelEnumSaveModeFull);

                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//Action_OpenTemplate

        /// <summary>
        /// Action to show the option dialog
        /// </summary>
        /// <param name="action"></param>
        private void Action_Options(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                QuaneVel.Windows.wpfOptions.FactoryShowDialog(System.Windows.Application.Current.MainWindow);

                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//Action_Options

        /// <summary>
        /// Action to save the project
        /// </summary>
        /// <param name="action"></param>
        private void Action_SaveProject(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                // Saves under the project's current name, whereas Action_SaveAsProject passes an
                // empty name.
                PWApp.SOLRIRELAction.BeginSaveProject(clsGuid.GetGuid(false), PWApp.SOLRIREL.Project.Name, false);

                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//Action_SaveProject

        /// <summary>
        /// Action to save the project under a new name/location
        /// </summary>
        /// <param name="action"></param>
        private void Action_SaveAsProject(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                PWApp.SOLRIRELAction.BeginSaveProject(clsGuid.GetGuid(false), "", false);

                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//Action_SaveAsProject

        /// <summary>
        /// Sets the current project as template
        /// </summary>
        /// <param name="action"></param>
        private void Action_SaveAsTemplate(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                PWApp.SOLRIRELAction.BeginSaveTemplate(clsGuid.GetGuid(false), "");

                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//Action_SaveAsTemplate

        /// <summary>
        /// Action to show the user administration dialog
        /// </summary>
        /// <param name="action"></param>
        private void Action_UserAdministration(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();

                // The kernel opens the user-administration window as a modal window for the
                // user-authentication object.
                PWApp.PWPO.BeginShowModalWindow(clsGuid.GetGuid(false), PWApp.PWUA, QuaneVelEnumUserinterfaceType.QuaneVelEnumUserinterfaceTypeUserAdministration);

                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//Action_UserAdministration

        /// <summary>
        /// Action to execute messages
        /// </summary>
        /// <param name="parameter"></param>
        private void CommandMessages_Action(object parameter)
        {
            try
            {
                // Opens the error log as a full-screen UI.
                PWDebug.TraceIn();
                
                ((TorneRo.App)Application.Current).ShowFullscreenUi(typeof(ctrlErrorLogUI));

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//CommandMessages_Action

        /// <summary>
        /// Action to execute popup of projectview
        /// </summary>
        /// <param name="parameter"></param>
        private void CommandProjectPopup_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();
                UIElement uiElement = parameter as UIElement;

                if (uiElement != null)
                {
                    ContextMenu menu = null;
                    // In multi-select mode the project view supplies its multi-select menu.
                    // Otherwise the device menu is built with a null second argument.
                    if (ProjectView.IsSelectModeActive)
                    {
                        menu = ProjectView.GetMultiSelectMenu();
                    }
                    else
                    {
                        menu = clsDeviceMenuHelper.GetDeviceMenu(ProjectView, null);
                    }                    

                    //Set placementtarget
                    menu.PlacementTarget = uiElement;

                    //Set open
                    menu.IsOpen = true;
                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//CommandProjectPopup_Action

        /// <summary>
        /// Action to trigger that the projecttree element was selected
        /// </summary>
        /// <param name="parameter"></param>
        private void CommandProjectSelected_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();
                // Clears the tree selection with forceset true. updatepwselection keeps its
                // default of true, so the kernel's selection is cleared as well, and the UI shown
                // for an empty selection is chosen.
                this.SetSelectedProjectNodeItem(null, true, true);
                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//CommandProjectSelected_Action

        /// <summary>
        /// Action to execute CommandToggleAdvancedView
        /// </summary>
        private void CommandToggleAdvancedView_Action()
        {
            try
            {
                PWDebug.TraceIn();
                // After toggling, ReducedView is set to the new AdvancedView value, so both end up
                // true or both false. The registry is only written in TryClose.
                this.ProjectView.AdvancedView = !this.ProjectView.AdvancedView;
                ProjectView.ReducedView = this.ProjectView.AdvancedView;

                //Persist
                if (m_MainCntCtrl != null)
                {
                    // Lets the control redraw the tree for the new flags when a control is
                    // attached.
                    m_MainCntCtrl.UpdateProjectView();
                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//CommandToggleAdvancedView_Action

        /// <summary>
        /// Action to execute CommandToggleReducedView
        /// </summary>
        private void CommandToggleReducedView_Action()
        {
            try
            {
                PWDebug.TraceIn();
                // While the advanced view is on, a press only turns it off and ReducedView keeps
                // its current value. Otherwise the reduced view is toggled.
                if (this.ProjectView.AdvancedView)
                {
                    this.ProjectView.AdvancedView = false;
                }
                else
                {
                    this.ProjectView.ReducedView = !this.ProjectView.ReducedView;
                }

                //Persist
                if (m_MainCntCtrl != null)
                {
                    m_MainCntCtrl.UpdateProjectView();
                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//CommandToggleReducedView_Action

        /// <summary>
        /// Action to execute CommandToggleSelectMode
        /// </summary>
        private void CommandToggleSelectMode_Action()
        {
            try
            {
                PWDebug.TraceIn();

                // The single selection is cleared before switching modes, so no single-item
                // selection carries into or out of multi-select.
                this.SetSelectedProjectNodeItem(null, true, true);
                this.ProjectView.IsSelectModeActive = !this.ProjectView.IsSelectModeActive;

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//CommandToggleSelectMode_Action

        /// <summary>
        /// Action to show the windowlist
        /// </summary>
        private void CommandWindowList_Action()
        {
            try
            {
                PWDebug.TraceIn();

                // In docked mode the existing window manager is shown again. Otherwise a new
                // window-list UI is created for each request.
                if (PWApp.DockedWindowView)
                {
                    //Reopen the windowmanager
                    ((TorneRo.App)Application.Current).ShowUi(m_MainCntCtrl.WindowManagerViewModel);
                }
                else
                {
                    //Create a uilist
                    ((TorneRo.App)Application.Current).ShowUi(new clsVMWindowListUI());
                }

                PWDebug.TraceOut();
            }
            catch (Exception e)
            {
                PWDebug.ShowException(e);
            }
        }//CommandWindowList_Action

        /// <summary>Handles the CollectionChanged event of the WindowList control.</summary>
        private void WindowList_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Only removals matter for the display. Every change still refreshes UICount at the
            // end.
            if (e.Action == NotifyCollectionChangedAction.Remove)
            {
                bool currentremoved = false;
                lock (m_LockObject)
                {
                    foreach (clsVMBaseUI item in e.OldItems)
                    {
                        // Compares each removed window with the displayed UI by hashkey. Reading
                        // UIHashkey re-enters the lock already held here.
                        if (item.Hashkey == this.UIHashkey)
                        {
                            currentremoved = true;
                        }
                    }
                }

                // The displayed UI was removed from the list, so the setter disposes it. The
                // current item is then reselected so that a replacement UI is chosen.
                if (currentremoved)
                {
                    //Set empty view
                    m_MainCntCtrl.ShowUi(null);
                    m_ViewModelWindowHeader.SetUIViewModel(null);
                    this.UIViewmodel = null;
                    this.SetSelectedProjectNodeItem(m_SelectedProjectNodeItem, true);
                }
            }

            this.OnPropertyChanged("UICount");
        }//WindowList_CollectionChanged

        /// <summary>
        /// Handles the SetSelectedProjectNodeEvent.
        /// </summary>
        private void SOLRIREL_SetSelectedProjectNodeEvent(object sender, QuaneVelEventActionProjectNodeArgs e)
        {
            // Kernel events can arrive on another thread, so the handler re-posts itself to the
            // GUI thread and returns.
            if (((IQuaneVelUIKernel)PWApp.PWPO).GUIThreadInvoker.InvokeRequired)
            {
                ((IQuaneVelUIKernel)PWApp.PWPO).GUIThreadInvoker.BeginInvoke(new Action<object, QuaneVelEventActionProjectNodeArgs>(this.SOLRIREL_SetSelectedProjectNodeEvent), sender, e);
                return;
            }

            clsVMNodeItem item = null;
            if (e.ProjectNode != null)
            {
                item = m_ViewModelProjectView.GetItemByProjectnodeId(e.ProjectNode.Id);
            }

            // Acts only when the node differs from the current selection. updatepwselection false
            // keeps this from sending the selection straight back to the kernel.
            if (item != m_SelectedProjectNodeItem)
            {
                this.SetSelectedProjectNodeItem(item, true, false, false);
            }
        }// SOLRIREL_SetSelectedProjectNodeEvent

        /// <summary>Handles the SOLRIREL_NameChangeEvent event.</summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="QuaneVelEventBaseArgs" /> instance containing the event data.</param>
        private void Project_NameChangeEvent(object sender, QuaneVelEventBaseArgs e)
        {
            try
            {
                PWDebug.TraceIn();

                //Replace extensions
                String hlp = ((IQuaneVelKernel)PWApp.SOLRIREL).Project.Name;
                if (!String.IsNullOrEmpty(hlp))
                {
                    // The extension is compared in upper case with the invariant culture, so tp5
                    // and TP5 are treated alike.
                    String ext = clsFile.GetExtension(hlp).ToUpper(CultureInfo.InvariantCulture);

                    // Names ending in TP6 or TP5 are stored as blank, so the label shows the
                    // generic project caption instead of the name.
                    if ((ext == "TP6") || (ext == "TP5"))
                    {
                        hlp = "";
                    }
                }

                // The stored name feeds UpdateProjectLabel, which shows only the bare file name.
                m_ProjectName = hlp;
                this.UpdateProjectLabel();
                PWDebug.TraceOut();
            }
            catch (Exception error)
            {
                PWDebug.ShowException(error);
            }
        }//SOLRIREL_NameChangeEvent

        /// <summary>Handles the DiagnosisActiveEvent event.</summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="QuaneVelEventBaseArgs" /> instance containing the event data.</param>
        private void Diagnosis_ActiveEvent(object sender, QuaneVelEventBaseArgs e)
        {
            // Calls UpdateDiagnosisButton directly, without re-posting to the GUI thread.
            UpdateDiagnosisButton();
        }//Diagnosis_ActiveEvent

        /// <summary>Handles the AddEvent event of the SOLRIREL_ErrorHandler control.</summary>
        private void ErrorHandler_AddEvent(object sender, QuaneVelEventActionErrorDescriptorArgs e)
        {
            // Re-posted to the GUI thread like the selection event, because it may show a dialog
            // and raises property changes.
            if (((IQuaneVelUIKernel)PWApp.PWPO).GUIThreadInvoker.InvokeRequired)
            {
                ((IQuaneVelUIKernel)PWApp.PWPO).GUIThreadInvoker.BeginInvoke(
                  new Action<object, QuaneVelEventActionErrorDescriptorArgs>(this.ErrorHandler_AddEvent), sender, e);
                return;
            }


            // When the program parameter is set, every added error opens its own details dialog
            // over the main window.
            if (PWApp.ProgramParameterShowDTMErrorMessages.Value)
            {
                //opens a details window with an already given view model
                wndLogDetails.FactoryShowDialog((IQuaneVelUIKernel)((TorneRo.App)Application.Current).PWApp.PWPO, System.Windows.Application.Current.MainWindow, new PWUtil.WPF.Classes.ViewModel.clsLogListItem(e.Error));
            }

            // The count text and the flag are re-announced for every added error.
            this.OnPropertyChanged("ErrorsAvailable");
            this.OnPropertyChanged("ErrorCountStr");
        }//ErrorHandler_AddEvent

        /// <summary>Handles the ClearEvent event of the SOLRIREL_ErrorHandler control.</summary>
        private void ErrorHandler_ClearEvent(object sender, QuaneVelEventActionBaseArgs e)
        {
            // After a clear, both values are read again, so the indicator hides and the count text
            // is refreshed.
            this.OnPropertyChanged("ErrorsAvailable");
            this.OnPropertyChanged("ErrorCountStr");
        }//ErrorHandler_ClearEvent
    }//clsVMMainCntQuaneVel
}//QuaneVel.Classes.ViewModel
