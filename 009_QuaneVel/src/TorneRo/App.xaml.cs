/*
 * Runs the WPF side of the application: OnStartup reads the command line and shows a splash
 * window, and applies the culture, font, colour and language resources. It then creates PWApp and
 * passes it two callbacks, DoStartup for logging and event hooks and DoWpfStartup for the main
 * window and the first content. That first content is an add-in, project or template named on the
 * command line, or otherwise the startup wizard. Open UIs are tracked as view models in
 * m_WindowList and m_CurrentUI under m_LockObject, and ShowUi, CloseUI and ShowQuaneVelUi keep
 * that list in step with the current main content. The frame-connector and catalogue interface
 * members let other code open windows, dialogs and message boxes; several of them re-invoke
 * themselves on the dispatcher thread when called from another thread. The recent-file and
 * template lists are saved on exit unless PWApp is in sandbox mode.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Windows;
using System.Windows.Markup;
using System.Windows.Media;
using DevExpress.Xpf.Core;

namespace TorneRo
{
  public partial class App : Application, QuaneVel.Interfaces.IQuaneVelFrameConnector, PWUtil.WPF.Interfaces.ICatalogueItemUI
  {
    /// <summary>
    /// Guards m_WindowList and m_CurrentUI; the LockObject property exposes the same instance so
    /// outside code can synchronise with the window bookkeeping done here.
    /// </summary>
    private object m_LockObject = new object();
    /// <summary>
    /// Caches the resolved text per enumItemText. The dictionary itself is the lock, and
    /// ProgramParameterLanguage_Changed clears it so texts are looked up again in the new language.
    /// </summary>
    private Dictionary<enumItemText, string> m_ItemTextList = new Dictionary<enumItemText, string>();
    /// <summary>
    /// UI view models in the order they were added; GetFilteredWindowList walks it backwards, so
    /// the newest entry comes first in its result.
    /// </summary>
    private System.Collections.ObjectModel.ObservableCollection<QuaneVel.Classes.ViewModel.clsVMBaseUI> m_WindowList = new System.Collections.ObjectModel.ObservableCollection<QuaneVel.Classes.ViewModel.clsVMBaseUI>();
    /// <summary>
    /// Limit for the recent-file list: passed when the list is read in DoWpfStartup and enforced by
    /// AddRecentFile, which drops the eleventh entry after each insert at the front.
    /// </summary>
    private const int CMAXFILECOUNT = 10;
    /// <summary>
    /// The read in DoWpfStartup and the save in OnExit use this same key, so the recent list
    /// persists across runs.
    /// </summary>
    private const string CPREVFILES = "WPFPREVIOUSFILES";
    /// <summary>
    /// Key used by the TemplateFileList getter to read saved template entries and by OnExit to
    /// write them back.
    /// </summary>
    private const string CPREVTEMPLATEFILES = "WPFPREVIOUSTEMPLATEFILES";
    /// <summary>
    /// Null until DoWpfStartup reads it; OnExit saves it only when it has been read.
    /// </summary>
    private List<QuaneVel.Classes.Data.clsFileDescription> m_RecentFileList;
    /// <summary>
    /// Stays null until the TemplateFileList getter first runs, so OnExit skips saving templates
    /// when they were never listed.
    /// </summary>
    private List<QuaneVel.Classes.Data.clsFileDescription> m_TemplateFileList;
    private QuaneVel.Windows.wpfMain m_MainWnd;
    /// <summary>
    /// View model of the current main content, set only through SetMainCnt. Callers cast it to
    /// IChildWindow and skip the call when the content does not implement that interface.
    /// </summary>
    private QuaneVel.Classes.ViewModel.clsVMMainCnt m_VMMainCnt;
    /// <summary>
    /// The UI last passed to ShowUi or SetCurrentUi. Lookups by hashkey fall back to it, and
    /// CloseUIInternal clears it when that UI is closed.
    /// </summary>
    private QuaneVel.Classes.ViewModel.clsVMBaseUI m_CurrentUI;
    /// <summary>
    /// Splash window shown during OnStartup; MessageBox also uses it as owner while MainWindow is
    /// still null.
    /// </summary>
    private QuaneVel.Windows.wpfStartup m_StartUpWnd;
    private QuaneVel.clsFileLogging m_FileLog;
    /// <summary>
    /// Separate lock for m_CatalogueList, so catalogue refreshes do not block the window-list lock.
    /// </summary>
    private object m_LockCatalogueListObject = new object();
    /// <summary>
    /// Cached catalogue; Action_ScanDeviceCatalogueEvent sets it to null so the next
    /// GetCatalogueList builds it without the old data.
    /// </summary>
    private List<PWUtil.WPF.Classes.ViewModel.clsVMCatalogueNodeItem> m_CatalogueList;
    /// <summary>
    /// Set once in OnStartup; it selects the splash variant and prefixes the colour resource keys
    /// in SetRepresentationMode.
    /// </summary>
    private bool m_PWDCMode;

    /// <summary>
    /// Raised after the catalogue cache has been cleared, so handlers that call GetCatalogueList
    /// get a rebuilt list.
    /// </summary>
    public event EventHandler CatalogueChanged;

    public bool CloseUIsAndReturnToHomeScreen { get; set; }
    /// <summary>
    /// True when the calling thread is not the dispatcher thread. The message box and connector
    /// members use it to call themselves again through Dispatcher.Invoke and return that result.
    /// </summary>
    private bool GUIThreadInvokeRequired
    {
      get
      {
        return (!System.Windows.Application.Current.Dispatcher.Thread.Equals(System.Threading.Thread.CurrentThread));
      }
    }

    /// <summary>
    /// Application.Current is null or another Application type under the designer; since "null is
    /// App" is false, a missing application also counts as design mode.
    /// </summary>
    public static bool InDesignMode
    {
      get 
      {
        // Don't run QuaneVel startup during development if there's no App instance corresponding to design mode
        // Test if an instance of the App class exists
        bool isInDesignMode = !(Application.Current is App);  
        return isInDesignMode;
      }
    }

    public object LockObject
    {
      get
      {
        return m_LockObject;
      }
    }

    public PWUtil.Language.Classes.Language MainLanguage { get; private set; }
    /// <summary>
    /// Forwards to the current main content when it implements IChildWindow; otherwise the getter
    /// returns false and the setter does nothing.
    /// </summary>
    public bool MainWindowProgressEnabled
    {
      get
      {
        bool isenabled = false;
        QuaneVel.Interfaces.IChildWindow iChildWindow = m_VMMainCnt as QuaneVel.Interfaces.IChildWindow;
        if (iChildWindow != null)
        {
          isenabled = iChildWindow.ProgressEnabled;
        }
        return isenabled;
      }
      set
      {
        QuaneVel.Interfaces.IChildWindow iChildWindow = m_VMMainCnt as QuaneVel.Interfaces.IChildWindow;
        if (iChildWindow != null)
        {
          iChildWindow.ProgressEnabled = value;
        }
      }
    }

    public bool PWDCMode
    {
      get { return m_PWDCMode; }
    }

    public QuaneVel.clsQuaneVelApplication PWApp { get; private set; }
    /// <summary>
    /// Returns the live list rather than a copy, so callers see AddRecentFile changes; it is null
    /// before DoWpfStartup runs.
    /// </summary>
    public System.Collections.Generic.IList<QuaneVel.Classes.Data.clsFileDescription> RecentFileList
    {
      get
      {
        return m_RecentFileList;
      }
    }

    /// <summary>
    /// The first access builds and caches the list; later calls return it without scanning the
    /// folder again, so templates added while running appear only through AddRecentFile.
    /// </summary>
    public List<QuaneVel.Classes.Data.clsFileDescription> TemplateFileList
    {
      get
      {
        if (m_TemplateFileList == null)
        {
          m_TemplateFileList = new List<QuaneVel.Classes.Data.clsFileDescription>();
          // Saved entries are only used to carry their stored data over to templates that still
          // exist on disk; saved paths whose file is gone are dropped.
          List<QuaneVel.Classes.Data.clsFileDescription> previousTplFileList = QuaneVel.Classes.Data.clsFileDescription.FactoryReadFileList(PWApp, CPREVTEMPLATEFILES, 0, true);

          List<string> tp6fullNameList = new List<string>();
          List<string> templatefullNameList = new List<string>();
          // When the template folder is missing the cached list stays empty for the rest of the
          // run.
          if (System.IO.Directory.Exists(PWApp.PWPO.SystemInformation.TemplatePath) == true)
          {
            string[] templateFullNames = System.IO.Directory.GetFiles(PWApp.PWPO.SystemInformation.TemplatePath, "*.TP6");
            if (templateFullNames != null)
            {
              foreach (string templateFullName in templateFullNames)
              {
                // Stores upper-cased names without extension so the TP5 check below compares names
                // case-insensitively, e.g. "Pump.tp6" hides "PUMP.TP5".
                tp6fullNameList.Add(System.IO.Path.GetFileNameWithoutExtension(templateFullName).ToUpper());
                templatefullNameList.Add(templateFullName);
              }
            }

            // only use TP5 templates that have not been converted to TP6 yet
            templateFullNames = System.IO.Directory.GetFiles(PWApp.PWPO.SystemInformation.TemplatePath, "*.TP5");
            // With Pump.TP6, Pump.TP5 and Valve.TP5 on disk, the result holds Pump.TP6 and
            // Valve.TP5.
            if (templateFullNames != null)
            {
              foreach (string templateFullName in templateFullNames)
              {
                string name = System.IO.Path.GetFileNameWithoutExtension(templateFullName).ToUpper();
                if (tp6fullNameList.Contains(name) == false)
                {
                  templatefullNameList.Add(templateFullName);
                }
              }
            }
          }
          // Sorts by full path with the default string comparer, so TP6 and TP5 files of different
          // names end up interleaved alphabetically.
          templatefullNameList.Sort();

          foreach (string template in templatefullNameList)
          {
            QuaneVel.Classes.Data.clsFileDescription entry = null;
            // Linear case-insensitive search for a saved entry with the same path; a hit keeps
            // that entry's stored fields such as LastUsed.
            foreach (QuaneVel.Classes.Data.clsFileDescription previousTplFile in previousTplFileList)
            {
              if (string.Compare(previousTplFile.Filename, template, true) == 0)
              {
                entry = previousTplFile;
                break;
              }
            }

            // No saved entry for this path: a fresh description is created from the path alone.
            if (entry == null)
            {
              entry = new QuaneVel.Classes.Data.clsFileDescription(template);
            }

            m_TemplateFileList.Add(entry);
          }
        }
        return m_TemplateFileList;
      }
    }

    public System.Collections.ObjectModel.ObservableCollection<QuaneVel.Classes.ViewModel.clsVMBaseUI> WindowList
    {
      get
      {
        return m_WindowList;
      }
    }

    public QuaneVel.Classes.ViewModel.clsVMWndMain VMMainWnd
    {
      get
      {
        return m_MainWnd.ViewModel;
      }
    }

    /// <summary>
    /// The previous list is handed to the factory so it can refresh rather than start over; it is
    /// null right after a catalogue scan event. A copy is returned so callers can enumerate it
    /// while another thread replaces the cache.
    /// </summary>
    public List<PWUtil.WPF.Classes.ViewModel.clsVMCatalogueNodeItem> GetCatalogueList()
    {
      List<PWUtil.WPF.Classes.ViewModel.clsVMCatalogueNodeItem> retval = null;
      lock (m_LockCatalogueListObject)
      {
        m_CatalogueList = PWUtil.WPF.Classes.ViewModel.clsVMCatalogueNodeItem.FactoryGetCatalogueList(
          this,
          PWApp.UserRoleFlag(JALREFEN.Enumerations.QuaneVelEnumUserRole.CatalogReader),
          m_CatalogueList);
        // The copy is made inside the lock, so it never reflects a half-replaced cache.
        retval = new List<PWUtil.WPF.Classes.ViewModel.clsVMCatalogueNodeItem>(m_CatalogueList);
      }
      return retval;
    }

    /// <summary>
    /// The cache holds the unfilled template, so one lookup serves calls with different fill
    /// values. Placeholders are filled outside the lock, and a null fillitems returns the template
    /// unchanged.
    /// </summary>
    public string GetString(enumItemText itemtext, params string[] fillitems)
    {
      string text = "";
      lock (m_ItemTextList)
      {
        if (m_ItemTextList.ContainsKey(itemtext) == true)
        {
          // Cache hit: the language object is not queried again until the cache is cleared on a
          // language change.
          text = m_ItemTextList[itemtext];
        }
        else
        {
          // Default ermitteln
          text = MainLanguage.GetString("Text", itemtext.ToString(), PWUtil5.EnumExtension.GetDescription(itemtext), Array.Empty<string>());

          // On a miss the language object is queried with section "Text", the enum name as key and
          // its Description attribute as fallback text, and the result is stored.
          m_ItemTextList.Add(itemtext, text);
        }
      }
      // With no fill items params gives an empty array, not null, so FillString still runs on the
      // cached text.
      if (fillitems != null)
      {
        text = PWUtil.Language.Classes.Language.FillString(text, fillitems);
      }
      return text;
    }

    /// <summary>
    /// Queues the delegate on the dispatcher and returns at once, without waiting for it or
    /// returning its result.
    /// </summary>
    internal void GuiThreadBeginInvoke(Delegate dlgt, params object[] args)
    {
      System.Windows.Application.Current.Dispatcher.BeginInvoke(dlgt, args);
    }

    /// <summary>
    /// Blocks the caller until the dispatcher has run the delegate, and returns its return value
    /// boxed as object.
    /// </summary>
    private object GUIThreadInvoke(Delegate dlgt, params object[] args)
    {
      return System.Windows.Application.Current.Dispatcher.Invoke(dlgt, args);
    }
    /// <summary>
    /// Startup order matters: the command line is validated first, then the install path and
    /// version, then the splash, culture, theme, font, PWApp and language, and only then
    /// PWApp.Initialize. Every failure ends in Shutdown with an exit code; base.OnStartup runs only
    /// when initialisation succeeds outside batch mode.
    /// </summary>
    [SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "1", Justification = "<Ausstehend>")]
    protected override void OnStartup(StartupEventArgs e)
    {
      // Carries a specific exit code into the UserCancel handler below; that handler changes it to
      // Cancel only when it is still NoError.
      QuaneVel.enumPWExitCode pwexitcode = QuaneVel.enumPWExitCode.NoError;
      try
      {
        QuaneVel.clsCmdLine cmdline = new QuaneVel.clsCmdLine(System.Environment.CommandLine, true);
        try
        {
          cmdline.Validate();
        }
        catch (JALREFEN.Exceptions.QuaneVelExceptionUserCancel)
        {
          // Cmdline to much arguments
          pwexitcode = QuaneVel.enumPWExitCode.ErrCmdlineManyArguments;
          // Rethrows so the outer UserCancel handler shuts down with ErrCmdlineManyArguments
          // instead of Cancel.
          throw;
        }

        // The ADDIN value only counts for PWDC mode when EXCLUSIVEADDIN or FORCEADDIN is also
        // given; a plain ADDIN leaves exclusiveaddin empty.
        string exclusiveaddin = "";
        if (cmdline.GetCmdLineEntry("EXCLUSIVEADDIN") != null ||
            cmdline.GetCmdLineEntry("FORCEADDIN") != null)
        {
          QuaneVel.clsCmdLineEntry cmdentry = cmdline.GetCmdLineEntry("ADDIN");
          if (cmdentry != null)
          {
            exclusiveaddin = cmdentry.Value;
          }
        }

        // The application path is needed for version data, the bundled fonts and the language
        // files, so a missing or empty path stops startup with a user message and exit code -99.
        string appPath = PWUtil5.GlobalConsts.GetApplicationPath();
        if (string.IsNullOrEmpty(appPath) == true)
        {
          throw new JALREFEN.Exceptions.QuaneVelExceptionUserMessage("The QuaneVel applicationpath ist not set or empty. Please check your installation.");
        }
        // Directory.Exists itself rarely throws; this block turns any exception raised while
        // checking the path into a user message that contains the path.
        try
        {
          if (System.IO.Directory.Exists(appPath) == false)
          {
            throw new JALREFEN.Exceptions.QuaneVelExceptionUserMessage("The QuaneVel application path " + appPath + " does not exist. Please check your installation.");
          }
        }
        catch (Exception ex)
        {
          throw new JALREFEN.Exceptions.QuaneVelExceptionUserMessage("The QuaneVel application path " + appPath + " is invalid. Error: " + ex.Message + ". Please check your installation.");
        }

        // The loaded version supplies the splash information and the extra language codes added
        // below.
        QuaneVel.modVersion.QuaneVelVersion quanevelVersion = new QuaneVel.modVersion.QuaneVelVersion();
        QuaneVel.modVersion.LoadVersion(ref quanevelVersion, appPath);
        // Exact, case-sensitive comparison of the ADDIN value with a fixed identifier; any other
        // value leaves PWDC mode off.
        m_PWDCMode = (exclusiveaddin == "{B4FBB95B-9759-40F0-A360-62F22E96B6BA}");

        // The splash is shown early so it is visible during the slow PWApp initialisation and can
        // own message boxes raised before the main window exists.
        m_StartUpWnd = new QuaneVel.Windows.wpfStartup(m_PWDCMode, quanevelVersion);
        m_StartUpWnd.Show();

        // overrides the default language for all FrmeworkElement (UI Controls)
        FrameworkElement.LanguageProperty.OverrideMetadata(typeof(FrameworkElement), new FrameworkPropertyMetadata(XmlLanguage.GetLanguage(System.Globalization.CultureInfo.CurrentCulture.IetfLanguageTag)));
        // The theme name is set before any window that uses theme resources is created later in
        // startup.
        ApplicationThemeHelper.UpdateApplicationThemeName();

        // Points PWFontFamily in the application's own dictionary at the Fonts folder under the
        // install path; the "#Name" part picks the family inside that folder. Only the first
        // matching dictionary is changed.
        foreach (ResourceDictionary resourceDictionary in System.Windows.Application.Current.Resources.MergedDictionaries)
        {
          if (resourceDictionary.Source.OriginalString.EndsWith(@"Dictionary\QuaneVelDictionary.xaml") == true)
          {
            resourceDictionary[@"PWFontFamily"] = new FontFamily(System.IO.Path.Combine(appPath, "Fonts", "#Fedra Sans Pro Book"));
            break;
          }
        }

        // PWApp must exist before the language setup below, because the language code is read from
        // its program parameter.
        PWApp = new QuaneVel.clsQuaneVelApplication(this);
        // Later representation-mode changes reapply the colour resources through
        // SetRepresentationMode.
        PWApp.RepresentationModeChanged += new EventHandler(PWApp_RepresentationModeChanged);
        {
          // Nine built-in language codes, extended by any code the installed version lists; a code
          // already present is not added twice.
          List<string> languageList = new List<string>() { "ENG", "GER", "FRA", "RUS", "SPA", "NLD", "JPN", "CHN", "POR" };
          foreach (string lang in quanevelVersion.SupportedLanguageList)
          {
            if (languageList.Contains(lang) == false)
            {
              languageList.Add(lang);
            }
          }
          // Language texts are loaded from the install path with English as the default language.
          MainLanguage = new PWUtil.Language.Classes.Language(appPath, "PWWPFLNG", "ENG", "English", 1033, languageList);

          // Selects the configured language, which must happen before any text is fetched through
          // GetString.
          MainLanguage.SetLanguage(PWApp.ProgramParameterLanguage.ValueFromString);
          // Publishing the language object globally lets the PWUtil.WPF controls use the same
          // texts as this application.
          PWUtil.WPF.Statics.Language = MainLanguage;
        }

        // Colours are applied here only when the parameter equals Default; afterwards
        // PWApp_RepresentationModeChanged reapplies them on each change.
        if (PWApp.ProgramParameterRepresentationMode == PWUtil5.enumRepresentation.Default) //Brand_default
        {
          SetRepresentationMode();
        }

        // Initialize calls back into DoStartup and DoWpfStartup and uses the splash as parent
        // window while it runs; the returned code decides how startup ends.
        pwexitcode = PWApp.Initialize(DoStartup, DoWpfStartup, new PWUtil.WPF.Classes.General.clsFormsParentWrapper(m_StartUpWnd), cmdline);
        if (pwexitcode == QuaneVel.enumPWExitCode.NoError)
        {
          // In batch mode the work is done inside Initialize, so the application shuts down with
          // NoError instead of entering normal operation.
          if (cmdline.GetCmdLineEntry("BATCHMODE") != null)
          {
            Shutdown((int)pwexitcode);
          }
          else
          {
            // Only this path raises the base startup handling, so Startup event handlers never run
            // in batch mode or after a failed initialisation.
            base.OnStartup(e);
          }
        }
        else
        {
          Shutdown((int)pwexitcode);
        }

        // Reached for success, batch mode and error codes alike; the exception handlers below shut
        // down without closing the splash here.
        m_StartUpWnd.Close();
      }
      catch (JALREFEN.Exceptions.QuaneVelExceptionUserCancel )
      {
        // Keeps a more specific code such as ErrCmdlineManyArguments, so only an unexplained
        // cancel maps to Cancel.
        if (pwexitcode == QuaneVel.enumPWExitCode.NoError)
        {
          pwexitcode = QuaneVel.enumPWExitCode.Cancel;
        }
        Shutdown((int)pwexitcode);
      }
      catch (JALREFEN.Exceptions.QuaneVelExceptionUserMessage ex)
      {
        PWUtil5.PWDebug.ShowMessage(ex.Message);
        // User-facing startup errors and unexpected exceptions both end with exit code -99 after
        // the message is shown.
        Shutdown(-99);
      }
      catch (Exception ex)
      {
        PWUtil5.PWDebug.ShowMessage("QuaneVel Startup Exception: " + ex.ToString());
        Shutdown(-99);
      }
    }

    /// <summary>
    /// The file lists are saved before PWApp.Shutdown because saving goes through PWApp. The
    /// process then ends through Environment.Exit with the application exit code.
    /// </summary>
    protected override void OnExit(ExitEventArgs e)
    {
      if (PWApp != null)
      {
        // In sandbox mode neither list is written, so changes made during the session are lost.
        if (PWApp.SandBoxMode == false)
        {
          if (m_RecentFileList != null)
          {
            QuaneVel.Classes.Data.clsFileDescription.FactorySaveFileList(PWApp, CPREVFILES, m_RecentFileList, false);
          }
          if (m_TemplateFileList != null)
          {
            QuaneVel.Classes.Data.clsFileDescription.FactorySaveFileList(PWApp, CPREVTEMPLATEFILES, m_TemplateFileList, true);
          }
        }

        if (m_FileLog != null)
        {
          // File logging exists only when PROT was given; it is disposed before PWApp shuts down.
          m_FileLog.Dispose();
          m_FileLog = null;
        }

        // Setting PWApp to null afterwards makes a second call of this method skip the whole
        // block.
        PWApp.Shutdown();
        PWApp = null;
      }
      // Passes on the code given to Shutdown, e.g. -99 after a startup error or the PWApp exit
      // code in batch mode.
      System.Environment.Exit(e.ApplicationExitCode);
      base.OnExit(e);
    }

    /// <summary>
    /// Callback passed to PWApp.Initialize. It enables file logging when PROT is given, using its
    /// value, and subscribes to catalogue scans, language changes and project renames.
    /// </summary>
    private void DoStartup(QuaneVel.clsCmdLine cmdline)
    {
      QuaneVel.clsCmdLineEntry cmdentry = cmdline.GetCmdLineEntry("PROT");
      if (cmdentry != null)
      {
        m_FileLog = new QuaneVel.clsFileLogging(PWApp.SOLRIREL.Log, cmdentry.Value);
      }

      // Catalogue scans invalidate m_CatalogueList and raise CatalogueChanged.
      PWApp.SOLRIREL.Action.ScanDeviceCatalogueEvent += Action_ScanDeviceCatalogueEvent;

      PWApp.ProgramParameterLanguage.Changed += new EventHandler(ProgramParameterLanguage_Changed);

      PWApp.SOLRIREL.Project.NameChangeEvent += Project_NameChangeEvent;
    }

    /// <summary>
    /// Second callback passed to PWApp.Initialize. It reads the recent files, turns the command
    /// line into an add-in, project or template to open, creates and shows the main window, and
    /// returns it wrapped as the Forms parent for later dialogs.
    /// </summary>
    private System.Windows.Forms.IWin32Window DoWpfStartup(QuaneVel.clsCmdLine cmdline)
    {
      // The recent list is read here, not in OnStartup, because reading it needs the initialised
      // PWApp.
      m_RecentFileList = QuaneVel.Classes.Data.clsFileDescription.FactoryReadFileList(PWApp, CPREVFILES, CMAXFILECOUNT, false);

      string uitypid = "";
      JALREFEN.Interfaces.IQuaneVelAddinKernel startupAddin = null;
      JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp = JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.NOTDEFINED;
      string uitypinfo = "";
      string wndtyp = "";
      string templateStartup = "";
      string projectStartup = "";

      // EXCLUSIVEADDIN and FORCEADDIN act the same here: each enables seamless mode and selects
      // the exclusive add-in container below.
      bool isExclusive = (cmdline.GetCmdLineEntry("EXCLUSIVEADDIN") != null);
      bool isForce = (cmdline.GetCmdLineEntry("FORCEADDIN") != null);

      // Seamless only with EXCLUSIVEADDIN or FORCEADDIN plus SEAMLESSMAINWINDOW. The value TABLET
      // (any case) makes it follow the current tablet mode; any other value, including an empty
      // one, turns it on.
      bool isSeamless = false;
      if (isExclusive || isForce)
      {
        QuaneVel.clsCmdLineEntry seamlessCmdEntry = cmdline.GetCmdLineEntry("SEAMLESSMAINWINDOW");
        if (seamlessCmdEntry != null)
        {
          // With SEAMLESSMAINWINDOW=tablet on a desktop without tablet mode the window keeps its
          // normal frame; with SEAMLESSMAINWINDOW=1 it is always seamless.
          if (string.IsNullOrEmpty(seamlessCmdEntry.Value) == false && string.Compare(seamlessCmdEntry.Value, "TABLET", true) == 0)
          {
            // Seamless if TABLET Mode Enabled
            isSeamless = PWUtil.WPF.Classes.General.clsTabletHelper.IsTabletMode;
          }
          else
          {
            isSeamless = true;
          }
        }
      }

      QuaneVel.clsCmdLineEntry cmdentry;

      // An EP entry is expanded into ADDIN, UITYPE, CONFIGSTRING, TEMPLATE, EPAPROFILE and
      // WINDOWTYPE entries before those are read below, so one EP value acts like passing them
      // separately.
      cmdentry = cmdline.GetCmdLineEntry("EP");
      if (cmdentry != null)
      {
        QuaneVel.clsEntryPointDesc entryPointDesc = new QuaneVel.clsEntryPointDesc(cmdentry.Value);

        cmdline.AddCmdLineEntry("ADDIN", entryPointDesc.AddinId);
        cmdline.AddCmdLineEntry("UITYPE", entryPointDesc.UiTyp.ToString());
        cmdline.AddCmdLineEntry("CONFIGSTRING", entryPointDesc.UiTypInfo);
        cmdline.AddCmdLineEntry("TEMPLATE", entryPointDesc.Template);
        cmdline.AddCmdLineEntry("EPAPROFILE", entryPointDesc.EpaProfile);
        cmdline.AddCmdLineEntry("WINDOWTYPE", entryPointDesc.WindowType);
      }

      // TEMPLATE and PROJECT are read whether or not an add-in is named; with an add-in the
      // project is ignored later.
      cmdentry = cmdline.GetCmdLineEntry("TEMPLATE");
      if (cmdentry != null)
      {
        templateStartup = cmdentry.Value;
      }
      cmdentry = cmdline.GetCmdLineEntry("PROJECT");
      if (cmdentry != null)
      {
        projectStartup = cmdentry.Value;
      }
      // The add-in is matched by exact, case-sensitive Id. If none matches, an error is shown and
      // startup goes on without an add-in, still honouring PROJECT or TEMPLATE.
      cmdentry = cmdline.GetCmdLineEntry("ADDIN");
      if (cmdentry != null)
      {
        uitypid = cmdentry.Value;
        foreach (JALREFEN.Interfaces.IQuaneVelAddinKernel addin in PWApp.PWPO.AddinCollection)
        {
          if (addin.Id == uitypid)
          {
            startupAddin = addin;
            break;
          }
        }
        if (startupAddin == null)
        {
          PWUtil5.PWDebug.ShowError(PWApp.PWPO, "Cmline argument /ADDIN: Addin not found!");
        }
        else
        {
          // UITYPE, CONFIGSTRING and WINDOWTYPE are read only once the add-in was found; otherwise
          // they have no effect.
          cmdentry = cmdline.GetCmdLineEntry("UITYPE");
          if (cmdentry != null)
          {
            try
            {
              // UITYPE must be the numeric enum value; a value that does not parse shows an error
              // and leaves the type NOTDEFINED.
              uityp = (JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType)Convert.ToInt32(cmdentry.Value);
            }
            catch
            {
              PWUtil5.PWDebug.ShowError(PWApp.PWPO, "Cmline argument /UITYPE: Invalid UITYPE");
            }
          }
          else
          {
            PWUtil5.PWDebug.ShowError(PWApp.PWPO, "Cmline argument /ADDIN: Cmdline argument UITYPE not found");
          }
          cmdentry = cmdline.GetCmdLineEntry("CONFIGSTRING");
          if (cmdentry != null)
          {
            uitypinfo = cmdentry.Value;
          }
          cmdentry = cmdline.GetCmdLineEntry("WINDOWTYPE");
          if (cmdentry != null)
          {
            wndtyp = cmdentry.Value;
          }
        }
      }

      // The main window is created before the content below is chosen, since SetMainCnt goes
      // through its view model.
      m_MainWnd = new QuaneVel.Windows.wpfMain(!isSeamless);

      // Any of an add-in, a project or a template opens directly; with none of them the startup
      // wizard is shown and cyclic update checks begin.
      if (startupAddin != null || string.IsNullOrEmpty(projectStartup) == false || string.IsNullOrEmpty(templateStartup) == false)
      {
        // EXCLUSIVEADDIN or FORCEADDIN gets the exclusive add-in container, which also receives
        // the seamless flag; otherwise the normal main content is used.
        if (isExclusive || isForce)
        {
          SetMainCnt(new QuaneVel.Controls.ctrlMainCntExclusivAddin(isSeamless));

        }
        else
        {
          SetMainCnt(new QuaneVel.Controls.ctrlMainCntQuaneVel());
        }
        try
        {
          if (startupAddin != null)
          {
            // With an add-in, a named template is opened first; if opening fails the add-in is not
            // started at all.
            if (string.IsNullOrEmpty(templateStartup) == false)
            {
              if (QuaneVel.Classes.Actions.clsActionOpenTemplate.FactoryOpenTemplate(templateStartup) == false)
              {
                startupAddin = null;
              }
            }
            if (startupAddin != null)
            {
              // Defaults to a modal, maximised start. The display type reported for the add-in
              // then narrows this, and a WINDOWTYPE value can override the maximised choice.
              bool showasmodal = true;
              bool maximized = true;
              JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp windowDisplayTyp = JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.NOTDEFINED;
              bool isAutoSequence = false;

              // When no user interface id is found, the defaults stay, so the add-in starts
              // through BeginStartApplication.
              if (QuaneVel.modUseCase.GetUserInterfaceProgId(startupAddin, uityp, uitypinfo, ref windowDisplayTyp, ref isAutoSequence) != "")
              {
                // ID_APPLICATION keeps the modal start. Any other type is non-modal, and it stays
                // maximised only for I_DISPLAY or ID_DIALOG.
                if (windowDisplayTyp != JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.ID_APPLICATION)
                {
                  showasmodal = false;

                  if (windowDisplayTyp != JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.I_DISPLAY && windowDisplayTyp != JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.ID_DIALOG)
                  {
                    maximized = false;
                  }
                }
              }

              if (showasmodal == true)
              {
                startupAddin.BeginStartApplication(uityp, uitypinfo, null, null);
              }
              else
              {
                // in cmd line you can overrule this with WINDOWTYPE=MDI
                if (wndtyp != "")
                {
                  // Any WINDOWTYPE other than MDI (any case) forces maximised; e.g. I_DISPLAY with
                  // WINDOWTYPE=mdi opens through BeginShowWindow instead of ShowModalWindow.
                  maximized = (wndtyp.ToUpper() != "MDI");
                }

                if (maximized == true)
                {
                  PWUtil5.AsyncActionHelper.ShowModalWindow(PWApp.PWPO, startupAddin, uityp, uitypinfo, null);
                }
                else
                {
                  // A fresh GUID is passed with the non-maximised window.
                  PWApp.PWPO.BeginShowWindow(PWUtil5.clsGuid.GetGuid(false), startupAddin, uityp, uitypinfo, null, null);
                }
              }
            }
          }
          else
          {
            // Without an add-in a project takes precedence: with both PROJECT and TEMPLATE only
            // the project opens.
            if (string.IsNullOrEmpty(projectStartup) == false)
            {
              QuaneVel.Classes.Actions.clsActionOpenProject.FactoryOpenProject(projectStartup);
            }
            else
            {
              if (string.IsNullOrEmpty(templateStartup) == false)
              {
                QuaneVel.Classes.Actions.clsActionOpenTemplate.FactoryOpenTemplate(templateStartup);
              }
            }
          }
        }
        catch (Exception ex)
        {
          // A failure while launching the command-line content is only reported; the main window
          // is still shown afterwards.
          PWUtil5.PWDebug.ShowError(PWApp.PWPO, "Cmline action error: " + ex.Message);
        }
      }
      else
      {
        // now start cyclic updates
        if (PWApp.SOLRIREL.UpdateManager != null)
        {
          ((JALREFEN.Interfaces.IQuaneVelUpdateManager2)PWApp.SOLRIREL.UpdateManager).BeginStartCyclicRefresh(-1, null, null);
        }

        // The wizard wraps a fresh main content and receives an empty project name.
        ShowStartupWizard(new QuaneVel.Controls.ctrlMainCntQuaneVel(), "");
      }

      // MainWindow is assigned after Show; until then MessageBox falls back to the splash window
      // as owner.
      m_MainWnd.Show();

      MainWindow = m_MainWnd;

      // PWApp uses the returned wrapper as parent for Windows Forms dialogs from here on.
      return new PWUtil.WPF.Classes.General.clsFormsParentWrapper(m_MainWnd);
    }

    /// <summary>
    /// Puts the given content behind the startup wizard in a fullscreen container; the button for
    /// available updates is created only when an update manager exists.
    /// </summary>
    public void ShowStartupWizard(QuaneVel.Controls.ctrlMainCnt maincnt, string projectname)
    {
      QuaneVel.Controls.ctrlButtonUpdatesAvailable activeUpdateButton = null;
      if (PWApp.SOLRIREL.UpdateManager != null)
      {
        activeUpdateButton = new QuaneVel.Controls.ctrlButtonUpdatesAvailable();
      }
      SetMainCnt(QuaneVel.Controls.ctrlMainCntFullscreenContainer.FactoryCreateControl(maincnt, QuaneVel.Controls.ctrlUIStartupWizard.FactoryCreateControl(projectname), false, false, true, null, activeUpdateButton));
    }

    /// <summary>
    /// Passes the content to the main window view model first and then records its view model, so
    /// later IChildWindow calls reach the new content. A null content clears the reference.
    /// </summary>
    public void SetMainCnt(QuaneVel.Controls.ctrlMainCnt maincnt)
    {
      m_MainWnd.ViewModel.SetMainCnt(maincnt);
      if (maincnt == null)
      {
        m_VMMainCnt = null;
      }
      else
      {
        m_VMMainCnt = maincnt.ViewModel;
        // Normal main content is asked to show its main view straight away; other content types
        // are left as they are.
        if (m_VMMainCnt is QuaneVel.Classes.ViewModel.clsVMMainCntQuaneVel)
        {
          (m_VMMainCnt as QuaneVel.Classes.ViewModel.clsVMMainCntQuaneVel).ShowMainContent();
        }
      }
    }

    /// <summary>
    /// Removes any entry whose Filename matches filename case-insensitively, then inserts a new
    /// entry built from the current project name and the current time at the front and trims the
    /// list to the limit. For TP6 or TP5 files it also updates the template list.
    /// </summary>
    public void AddRecentFile(string filename)
    {
      foreach (QuaneVel.Classes.Data.clsFileDescription filedesc in m_RecentFileList)
      {
        if (string.Compare(filedesc.Filename, filename, true) == 0)
        {
          m_RecentFileList.Remove(filedesc);
          break;
        }
      }
      
      // The saved LastUsed of this entry is copied to a matching template below.
      QuaneVel.Classes.Data.clsFileDescription fileddesc = new QuaneVel.Classes.Data.clsFileDescription(PWApp.SOLRIREL.Project.Name, DateTime.Now);
      m_RecentFileList.Insert(0, fileddesc);
      // With 10 entries already stored, the insert makes 11 and the oldest, now at index 10, is
      // dropped.
      if (m_RecentFileList.Count > CMAXFILECOUNT)
      {
        m_RecentFileList.RemoveAt(CMAXFILECOUNT);
      }

      // The extension is compared upper-cased with the invariant culture, so "x.tp6" counts as a
      // template.
      string ext = PWUtil5.clsFile.GetExtension(filename).ToUpper(System.Globalization.CultureInfo.InvariantCulture);
      if (ext == "TP6" ||
          ext == "TP5")
      {
        bool found = false;
        // Going through the property builds the template list if needed, so m_TemplateFileList is
        // not null further down.
        foreach (QuaneVel.Classes.Data.clsFileDescription template in this.TemplateFileList)
        {
          if (string.Compare(filename, template.Filename, true) == 0)
          {
            template.LastUsed = fileddesc.LastUsed;
            found = true;
            break;
          }
        }
        // A template not yet listed is added only when it lies directly in the template folder;
        // files elsewhere stay out of the template list.
        if (found == false)
        {
          // Both folders are made absolute and given a trailing backslash, so "C:\Tpl" and
          // "C:\Tpl\" compare equal, and the case-insensitive comparison follows.
          string tpdsdtdir = System.IO.Path.GetFullPath(PWApp.PWPO.SystemInformation.TemplatePath);
          string filedir = System.IO.Path.GetFullPath(System.IO.Path.GetDirectoryName(filename));
          if (tpdsdtdir.EndsWith(@"\") == false)
          {
            tpdsdtdir += @"\";
          }
          if (filedir.EndsWith(@"\") == false)
          {
            filedir += @"\";
          }
          if (string.Compare(tpdsdtdir, filedir, true) == 0)
          {
            // Rebuilding through a SortedList keyed by filename keeps the template list ordered by
            // path after the insert; the filename was just shown not to be in the list.
            SortedList<string, QuaneVel.Classes.Data.clsFileDescription> l = new SortedList<string, QuaneVel.Classes.Data.clsFileDescription>();

            foreach (QuaneVel.Classes.Data.clsFileDescription template in m_TemplateFileList)
            {
              l.Add(template.Filename, template);
            }
            l.Add(filename, fileddesc);

            m_TemplateFileList.Clear();
            foreach (KeyValuePair<string, QuaneVel.Classes.Data.clsFileDescription> keyvaluepair in l)
            {
              m_TemplateFileList.Add(keyvaluepair.Value);
            }
          }
        }
      }
    }

    /// <summary>
    /// Closes by hashkey; only the first list entry with that key is removed.
    /// </summary>
    public void CloseUI(string hashkey)
    {
      CloseUIInternal(hashkey, null);
    }

    /// <summary>
    /// Closes a known view model by reference.
    /// </summary>
    public void CloseUI(QuaneVel.Classes.ViewModel.clsVMBaseUI viewmodel)
    {
      CloseUIInternal(null, viewmodel);
    }

    /// <summary>
    /// Under the lock it removes the UI from m_WindowList and clears m_CurrentUI if it was that UI.
    /// Outside the lock it tells the main content, renumbers the caption suffixes of same-keyed
    /// windows and finally disposes the view model.
    /// </summary>
    private void CloseUIInternal(string hashkey, QuaneVel.Classes.ViewModel.clsVMBaseUI viewmodel)
    {
      // When nothing matches the hashkey the view model stays null, but the main content is still
      // told about the hashkey below.
      lock (m_LockObject)
      {
        if (viewmodel == null)
        {
          foreach (QuaneVel.Classes.ViewModel.clsVMBaseUI aviewmodel in m_WindowList)
          {
            if (aviewmodel.Hashkey == hashkey)
            {
              viewmodel = aviewmodel;
              m_WindowList.Remove(aviewmodel);
              break;
            }
          }
        }
        else
        {
          foreach (QuaneVel.Classes.ViewModel.clsVMBaseUI aviewmodel in m_WindowList)
          {
            if (aviewmodel == viewmodel)
            {
              m_WindowList.Remove(viewmodel);
              break;
            }
          }
        }

        // Clearing m_CurrentUI stops ShowUi and ShowQuaneVelUi from reusing a disposed view model
        // through the hashkey fallback.
        if (m_CurrentUI != null)
        {
          if (m_CurrentUI == viewmodel)
          {
            m_CurrentUI = null;
          }
        }
      }

      // The main content is called outside the lock, which keeps the lock out of its close
      // handling.
      QuaneVel.Interfaces.IChildWindow iChildWindow = m_VMMainCnt as QuaneVel.Interfaces.IChildWindow;
      if (iChildWindow != null)
      {
        iChildWindow.CloseUi(hashkey, viewmodel);
      }

      if (viewmodel != null)
      {
        // Only a closed window that had a suffix triggers renumbering of the windows sharing its
        // hashkey.
        if (string.IsNullOrEmpty(viewmodel.CaptionSuffix) == false)
        {
          List<QuaneVel.Classes.ViewModel.clsVMBaseUI> suffixUiList = new List<QuaneVel.Classes.ViewModel.clsVMBaseUI>();
          lock (m_LockObject)
          {
            foreach (QuaneVel.Classes.ViewModel.clsVMBaseUI aviewmodel in m_WindowList)
            {
              if (aviewmodel.Hashkey == viewmodel.Hashkey)
              {
                suffixUiList.Add(aviewmodel);
              }
            }
          }
          // One remaining window loses its suffix. With several, they get " [0]", " [1]" and so
          // on; e.g. closing " [1]" of three leaves " [0]" and " [1]".
          if (suffixUiList.Count > 0)
          {
            if (suffixUiList.Count == 1)
            {
              suffixUiList[0].CaptionSuffix = "";
            }
            else
            {
              for (int i = 0; i < suffixUiList.Count; i++)
              {
                suffixUiList[i].CaptionSuffix = " [" + i.ToString() + "]";
              }
            }
          }
        }

        // Disposed last, after the main content and the suffix renumbering no longer need it.
        viewmodel.Dispose();
      }

    }

    /// <summary>
    /// Builds a new collection, newest first; e.g. list A, B, C gives C, B, A minus the entries the
    /// filter rejects. The window list itself is not changed.
    /// </summary>
    public System.Collections.ObjectModel.ObservableCollection<QuaneVel.Classes.ViewModel.clsVMBaseUI> GetFilteredWindowList(JALREFEN.Interfaces.IQuaneVelProjectNode projnod, bool includemasterui = true)
    {
      System.Collections.ObjectModel.ObservableCollection<QuaneVel.Classes.ViewModel.clsVMBaseUI> retval = new System.Collections.ObjectModel.ObservableCollection<QuaneVel.Classes.ViewModel.clsVMBaseUI>();
      for (int i = (m_WindowList.Count - 1); i >= 0; i--)
      {
        bool showcloseicon = false;
        QuaneVel.Classes.ViewModel.clsVMBaseUI wnidowmodel = m_WindowList[i];

        // Without a project node, every window is listed except QuaneVel UIs whose source is a
        // Kernel object. With a node, master-node UIs (when includemasterui is set) and UIs whose
        // source is that node are listed.
        if (projnod == null)
        {
          QuaneVel.Classes.ViewModel.clsVMQuaneVelUI vmd = wnidowmodel as QuaneVel.Classes.ViewModel.clsVMQuaneVelUI;
          if (vmd != null)
          {
            showcloseicon = ((vmd.Source == null) || (vmd.Source.ObjectTyp != JALREFEN.Enumerations.QuaneVelEnumObjectTyp.Kernel));
          }
          else
          {
            showcloseicon = true;
          }
        }
        else
        {
          // With a node, master-node UIs count only when includemasterui is true, which is its
          // default.
          showcloseicon = (includemasterui == true) && (wnidowmodel.IsMasterProjectNodeUI == true);
          if (showcloseicon == false)
          {
            if (wnidowmodel is QuaneVel.Classes.ViewModel.clsVMQuaneVelUI)
            {
              showcloseicon = (((wnidowmodel as QuaneVel.Classes.ViewModel.clsVMQuaneVelUI).Source) == projnod);
            }
          }
        }

        if (showcloseicon == true)
        {
          retval.Add(wnidowmodel);
        }
      }
      return retval;
    }

    /// <summary>
    /// Resolves the text through GetString, including the cache and placeholder filling, and shows
    /// it with the string overload.
    /// </summary>
    public void MessageBox(enumItemText msgid, params string[] textitems)
    {
      string msg = GetString(msgid, textitems);
      MessageBox(msg);
    }

    /// <summary>
    /// Off the dispatcher thread this method calls itself through Dispatcher.Invoke and waits, so
    /// the box always opens on the UI thread.
    /// </summary>
    public void MessageBox(string text)
    {
      if (GUIThreadInvokeRequired == true)
      {
        GUIThreadInvoke(new Action<string>(MessageBox), new object[] { text });
        return;
      }

      QuaneVel.Windows.wpfMessageBox.FactoryShowMessageBox(MainWindow, text);
    }

    public PWUtil.WPF.Interfaces.enumMsgBoxResult MessageBox(enumItemText msgid, PWUtil.WPF.Interfaces.enumMsgBoxButtons buttons, params string[] textitems)
    {
      string msg = GetString(msgid, textitems);
      return MessageBox(msg, buttons);
    }

    /// <summary>
    /// Cancel is the result if nothing else sets it. Off the dispatcher thread it calls itself
    /// through Dispatcher.Invoke and returns that result.
    /// </summary>
    public PWUtil.WPF.Interfaces.enumMsgBoxResult MessageBox(string text, PWUtil.WPF.Interfaces.enumMsgBoxButtons buttons)
    {
      PWUtil.WPF.Interfaces.enumMsgBoxResult result = PWUtil.WPF.Interfaces.enumMsgBoxResult.Cancel;

      if (GUIThreadInvokeRequired == true)
      {
        result = (PWUtil.WPF.Interfaces.enumMsgBoxResult)GUIThreadInvoke(new Func<string, PWUtil.WPF.Interfaces.enumMsgBoxButtons, PWUtil.WPF.Interfaces.enumMsgBoxResult>(MessageBox), new object[] { text, buttons });
        return (result);
      }

      // Before MainWindow is set the splash owns the box. Explicit shutdown mode keeps the
      // application alive while the box closes, and the finally block restores closing on the last
      // window.
      if (MainWindow == null && m_StartUpWnd != null)
      {
        ShutdownMode = ShutdownMode.OnExplicitShutdown;
        try
        {
          result = QuaneVel.Windows.wpfMessageBox.FactoryShowMessageBox(m_StartUpWnd, text, buttons);
        }
        catch (Exception ex)
        {
          throw (ex);
        }
        finally
        {
          ShutdownMode = ShutdownMode.OnLastWindowClose;
        }

      }
      else
      {
        result = QuaneVel.Windows.wpfMessageBox.FactoryShowMessageBox(MainWindow, text, buttons);
      }

      return (result);
    }

    /// <summary>
    /// Each named resource's Color key, and its Brush if that is a SolidColorBrush, is overwritten
    /// with the variant for the current representation mode. The key is the mode name, prefixed
    /// with "PWDC" in PWDC mode.
    /// </summary>
    private void SetRepresentationMode()
    {
      ResourceDictionary pwDic = null;
      // There is no break, so if several merged dictionaries match, the last one is used.
      foreach (ResourceDictionary resourceDictionary in System.Windows.Application.Current.Resources.MergedDictionaries)
      {
        if (resourceDictionary.Source.OriginalString.EndsWith(@"Dictionary\QuaneVelDictionary.xaml") == true)
        {
          pwDic = resourceDictionary;
        }
      }
      if (pwDic != null)
      {
        string representationkey = PWApp.ProgramParameterRepresentationMode.ToString();
        if (m_PWDCMode)
        {
          representationkey = "PWDC" + representationkey;
        }
        SetResource(pwDic, representationkey, "PWHighlightWarning");
        SetResource(pwDic, representationkey, "PWHighlightSuccess");
        SetResource(pwDic, representationkey, "PWWindowBackground");
        SetResource(pwDic, representationkey, "PWText");
        SetResource(pwDic, representationkey, "PWTreeLevel1");
        SetResource(pwDic, representationkey, "PWTreeLevel2");
        SetResource(pwDic, representationkey, "PWTreeLevel3");
        SetResource(pwDic, representationkey, "PWTreeLevel4");
        SetResource(pwDic, representationkey, "PWTextHighlight");
        SetResource(pwDic, representationkey, "PWProjectBackground");
        SetResource(pwDic, representationkey, "PWBackground");
        SetResource(pwDic, representationkey, "PWMultiWindowInfoBackground");
        SetResource(pwDic, representationkey, "PWMainBackground");
        SetResource(pwDic, representationkey, "PWDTMBackground");
        SetResource(pwDic, representationkey, "PWOffline");
        SetResource(pwDic, representationkey, "PWLogoItem1");
        SetResource(pwDic, representationkey, "PWLogoItem2");
        SetResource(pwDic, representationkey, "PWMenuItemSeparator");
        SetResource(pwDic, representationkey, "PWWindowListCircle");
        SetResource(pwDic, representationkey, "PWErrorListCircle");
        SetResource(pwDic, representationkey, "PWMessageBoxButtonBack");
        SetResource(pwDic, representationkey, "PWMessageBoxButtonText");
        SetResource(pwDic, representationkey, "PWTextBoxBack");
        SetResource(pwDic, representationkey, "PWTextBoxText");
        SetResource(pwDic, representationkey, "PWRowForegroundHighlight");
        SetResource(pwDic, representationkey, "PWRowBackgroundHighlight");
        SetResource(pwDic, representationkey, "PWProgressBar");
        SetResource(pwDic, representationkey, "PWSearchBorder");
      }
    }

    /// <summary>
    /// With representation "X" and name "PWText", "PWTextColor" receives the value of
    /// "X_PWTextColor". If "PWTextBrush" is a SolidColorBrush it is replaced by a new brush of that
    /// colour with the old opacity. The variant key must exist, because a missing key yields null
    /// and the Color cast fails.
    /// </summary>
    private void SetResource(ResourceDictionary dict, string representation, string name)
    {
      dict[name + "Color"] = dict[representation + "_" + name + "Color"];

      if (dict[name + "Brush"] is SolidColorBrush)
      {
        SolidColorBrush oldBrush = (dict[name + "Brush"] as SolidColorBrush);
        // A new brush object is stored under the key instead of the old brush being changed.
        SolidColorBrush newBrush = new SolidColorBrush((Color)dict[name + "Color"]);
        newBrush.Opacity = oldBrush.Opacity;
        dict[name + "Brush"] = newBrush;
      }
    }

    /// <summary>
    /// The type needs a public parameterless constructor and must derive from UserControl, or the
    /// cast fails.
    /// </summary>
    public void ShowFullscreenUi(Type uitype, Action closecallback = null)
    {
      ShowFullscreenUi((System.Windows.Controls.UserControl)Activator.CreateInstance(uitype), closecallback);
    }

    /// <summary>
    /// The current main content becomes the background of a fullscreen container holding the given
    /// control, with closecallback handed to that container.
    /// </summary>
    public void ShowFullscreenUi(System.Windows.Controls.UserControl ui, Action closecallback = null)
    {
      SetMainCnt(QuaneVel.Controls.ctrlMainCntFullscreenContainer.FactoryCreateControl(VMMainWnd.MainContent, ui, true, false, true, closecallback, null));
    }

    /// <summary>
    /// Reuses an open UI with this hashkey, checking the window list first and then the current UI.
    /// Otherwise it creates a control of uitype, which must derive from ctrlBaseUIWpf, and shows
    /// its view model.
    /// </summary>
    public QuaneVel.Classes.ViewModel.clsVMBaseUI ShowUi(string hashkey, Type uitype, JALREFEN.Interfaces.IQuaneVelProjectNode projectnode)
    {
      QuaneVel.Classes.ViewModel.clsVMBaseUI viewmodel = null;

      lock (m_LockObject)
      {
        foreach (QuaneVel.Classes.ViewModel.clsVMBaseUI aviewmodel in m_WindowList)
        {
          if (aviewmodel.Hashkey == hashkey)
          {
            viewmodel = aviewmodel;
            break;
          }
        }
        if (viewmodel == null)
        {
          if ((m_CurrentUI != null) && (m_CurrentUI.Hashkey == hashkey))
          {
            viewmodel = m_CurrentUI;
          }

        }
      }
      if (viewmodel == null)
      {
        // The new control is only reachable through its view model from here on.
        QuaneVel.Controls.ctrlBaseUIWpf baseui = (QuaneVel.Controls.ctrlBaseUIWpf)Activator.CreateInstance(uitype);
        viewmodel = baseui.ViewModel;
      }

      ShowUi(viewmodel, projectnode);

      return viewmodel;
    }

    /// <summary>
    /// Lists the UI when it asks to be listed, or when docked view is on and it is an add-device
    /// UI; it is never listed twice. It always becomes the current UI, and then the main content
    /// shows it outside the lock.
    /// </summary>
    public void ShowUi(QuaneVel.Classes.ViewModel.clsVMBaseUI uiviewmodel, JALREFEN.Interfaces.IQuaneVelProjectNode projectnode = null)
    {
      QuaneVel.Interfaces.IChildWindow iChildWindow = m_VMMainCnt as QuaneVel.Interfaces.IChildWindow;

      lock (m_LockObject)
      {
        if ((uiviewmodel.AddToWindowList == true) ||
            ((PWApp.DockedWindowView == true) && (uiviewmodel is QuaneVel.Classes.ViewModel.clsVMAddDeviceUI)))
        {
          if (m_WindowList.Contains(uiviewmodel) == false)
          {
            m_WindowList.Add(uiviewmodel);
          }
        }
        m_CurrentUI = uiviewmodel;
      }

      if (iChildWindow != null)
      {
        iChildWindow.ShowUi(uiviewmodel, projectnode);
      }
    }

    /// <summary>
    /// Only records the current UI; the window list and the main content are left unchanged.
    /// </summary>
    public void SetCurrentUi(QuaneVel.Classes.ViewModel.clsVMBaseUI uiviewmodel)
    {
      lock (m_LockObject)
      {
        m_CurrentUI = uiviewmodel;
      }
    }


    /// <summary>
    /// Returns the control for a descriptor's user interface. Fullscreen display types replace the
    /// main content. Other types reuse an open window found by hashkey, by the current UI or by
    /// matching source and normalised type info, or else create and list a new one. A window
    /// without a control is closed and raises UserCancel.
    /// </summary>
    private JALREFEN.Interfaces.IQuaneVelWindow ShowQuaneVelUi(JALREFEN.Interfaces.IQuaneVelDescriptor src, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uitype, string uitypeinfo, JALREFEN.Interfaces.IQuaneVelControl pwctrl)
    {
      JALREFEN.Interfaces.IQuaneVelWindow control = null;

      // determine window type
      JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp windowDisplayTyp = JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.NOTDEFINED;
      // Without control information the display type stays NOTDEFINED, which leads to the normal
      // windowed path.
      JALREFEN.Classes.QuaneVelUserInterfaceInformation controlinformation = QuaneVel.Classes.Helper.clsQuaneVelHelpers.GetControlInformation(src, uitype, uitypeinfo, false);
      if (controlinformation != null)
      {
        // addin has overwritten defaults with his spec
        windowDisplayTyp = controlinformation.WindowDisplayType;
      }

      // Both fullscreen types embed the control in a fullscreen container; the container's flag
      // differs only between plain fullscreen and the popup variant.
      if ((windowDisplayTyp == JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.ID_EMBEDDED_FULLSCREEN) ||
          (windowDisplayTyp == JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.ID_EMBEDDED_FULLSCREEN_POPUP))
      {
        Exception resultException = null;
        JALREFEN.Interfaces.IQuaneVelWindow pwwnd = QuaneVel.Classes.Helper.clsQuaneVelHelpers.GetWindowControl(src, uitype, uitypeinfo, pwctrl, out resultException);
        if (resultException == null)
        {
          // Only a WPF UserControl can be embedded, so any other window control type raises an
          // exception.
          if (pwwnd is System.Windows.Controls.UserControl)
          {
            SetMainCnt(QuaneVel.Controls.ctrlMainCntFullscreenContainer.FactoryCreateControl(VMMainWnd.MainContent, (pwwnd as System.Windows.Controls.UserControl), true, false, (windowDisplayTyp == JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp.ID_EMBEDDED_FULLSCREEN), null , null ));
            control = pwwnd;
          }
          else
          {
            throw new Exception("Only wpf UserContol supported for QuaneVelEnumWindowDisplayTyp.ID_EMBEDDED_FULLSCREEN");
          }
        }
        else
        {
          throw resultException;
        }
      }
      else
      {

        QuaneVel.Classes.ViewModel.clsVMBaseUI wnd = null;

        string hashkey;
        // WindowList requests skip the search and always open a new window, which is numbered
        // further down.
        if (uitype != JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.WindowList)
        {
          hashkey = QuaneVel.Controls.ctrlQuaneVelUI.GetHashkey(src, uitype, uitypeinfo);
          lock (m_LockObject)
          {
            // The whole search, including the current-UI fallback, runs only when the list has
            // entries, so with an empty list m_CurrentUI is never reused here.
            if (m_WindowList.Count > 0)
            {
              foreach (QuaneVel.Classes.ViewModel.clsVMBaseUI window in m_WindowList)
              {
                if (window.Hashkey == hashkey)
                {
                  wnd = window;
                  break;
                }
              }

              if (wnd == null)
              {
                if ((m_CurrentUI != null) && (m_CurrentUI.Hashkey == hashkey))
                {
                  wnd = m_CurrentUI;
                }
              }
              // Fallback for project nodes: an open window of the same source whose control shows
              // the same function counts as a match even when the hashkey differs.
              if ((wnd == null) && (src != null) && (src is JALREFEN.Interfaces.IQuaneVelProjectNode) && (src is JALREFEN.Interfaces.IQuaneVelControlInformation))
              {
                JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType wwuitype = uitype;
                string uitypinfo = uitypeinfo;

                // A Master request is first resolved to the concrete type and info the node
                // reports, so it can match a window opened for that concrete type.
                if (wwuitype == JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.Master)
                {
                  JALREFEN.Classes.QuaneVelUserInterfaceInformation info = QuaneVel.Classes.Helper.clsQuaneVelHelpers.GetControlInformation(src, wwuitype, uitypinfo, false);
                  if (info != null)
                  {
                    if (info.UiTyp.HasValue)
                    {
                      wwuitype = info.UiTyp.Value;
                      uitypinfo = info.UiTypInfo;
                    }
                  }
                }
                // For NOTDEFINED the "FUNCTIONID=" prefix is stripped, so "FUNCTIONID=Abc" and
                // "Abc" compare equal.
                if (wwuitype == JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.NOTDEFINED)
                {
                  if (uitypinfo.StartsWith("FUNCTIONID="))
                  {
                    uitypinfo = uitypinfo.Substring("FUNCTIONID=".Length);
                  }
                }

                // Each candidate's own type and info go through the same Master resolution and
                // prefix stripping before only the info strings are compared.
                foreach (QuaneVel.Classes.ViewModel.clsVMBaseUI aviewmodel in m_WindowList)
                {
                  QuaneVel.Classes.ViewModel.clsVMQuaneVelUI pwtw = (aviewmodel as QuaneVel.Classes.ViewModel.clsVMQuaneVelUI);
                  if (pwtw != null)
                  {
                    if ((src == pwtw.Source) && (pwtw.PWCtrl != null))
                    {
                      JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType innerwwuitype = pwtw.PWCtrl.UiTyp;
                      string inneruitypinfo = pwtw.PWCtrl.UiTypInfo;
                      if (innerwwuitype == JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.Master)
                      {
                        JALREFEN.Classes.QuaneVelUserInterfaceInformation innerinfo = QuaneVel.Classes.Helper.clsQuaneVelHelpers.GetControlInformation(src, innerwwuitype, inneruitypinfo, false);
                        if (innerinfo != null)
                        {
                          if (innerinfo.UiTyp.HasValue)
                          {
                            innerwwuitype = innerinfo.UiTyp.Value;
                            inneruitypinfo = innerinfo.UiTypInfo;
                          }
                        }
                      }
                      if (innerwwuitype == JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.NOTDEFINED)
                      {
                        if (inneruitypinfo.StartsWith("FUNCTIONID="))
                        {
                          inneruitypinfo = inneruitypinfo.Substring("FUNCTIONID=".Length);
                        }
                      }
                      if (inneruitypinfo == uitypinfo)
                      {
                        wnd = aviewmodel;
                        break;
                      }
                    }
                  }
                }
              }
            }
          }
        }

        if (wnd == null)
        {
          // create View sheet

          Exception resultException = null;
          // The window control comes through the helper; if it reports an exception, no new window
          // is created.
          JALREFEN.Interfaces.IQuaneVelWindow pwWindow = QuaneVel.Classes.Helper.clsQuaneVelHelpers.GetWindowControl(src, uitype, uitypeinfo, pwctrl, out resultException);
          if (resultException == null)
          {
            // The wrapper loads the control with the resolved display type; a load error ends up
            // in the throw below.
            QuaneVel.Controls.ctrlQuaneVelUI wndwpf = new QuaneVel.Controls.ctrlQuaneVelUI();
            resultException = wndwpf.LoadUi(src, uitype, uitypeinfo, windowDisplayTyp, pwWindow);
            if (resultException == null)
            {
              wnd = wndwpf.ViewModel;
              // Extra WindowList windows get suffixes: with one open window of that key it becomes
              // " [0]" and the new one " [1]". A first window gets none.
              if (uitype == JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.WindowList)
              {
                // Windowlist
                List<QuaneVel.Classes.ViewModel.clsVMBaseUI> suffixUiList = new List<QuaneVel.Classes.ViewModel.clsVMBaseUI>();
                lock (m_LockObject)
                {
                  foreach (QuaneVel.Classes.ViewModel.clsVMBaseUI aviewmodel in m_WindowList)
                  {
                    if (aviewmodel.Hashkey == wnd.Hashkey)
                    {
                      suffixUiList.Add(aviewmodel);
                    }
                  }
                }
                if (suffixUiList.Count > 0)
                {
                  suffixUiList.Add(wnd);
                  for (int i = 0; i < suffixUiList.Count; i++)
                  {
                    suffixUiList[i].CaptionSuffix = " [" + i.ToString() + "]";
                  }
                }
              }
            }
          }
          if (resultException != null)
          {
            throw resultException;
          }
        }

        // A reused or new window is shown, which lists it and makes it current, before its control
        // is read.
        if (wnd != null)
        {
          ShowUi(wnd, src as JALREFEN.Interfaces.IQuaneVelProjectNode);
          control = (wnd as QuaneVel.Classes.ViewModel.clsVMQuaneVelUI).PWCtrl;
          // A window without a control cannot be used, so it is closed and the request ends as a
          // user cancel, which ShowWindow does not report as an error.
          if (control == null)
          {
            CloseUI(wnd);
            throw new JALREFEN.Exceptions.QuaneVelExceptionUserCancel();
          }
        }
      }
      return (control);
    }

    /// <summary>
    /// The text cache is cleared before the language changes so GetString reloads texts; then the
    /// main window and every listed window get the new language.
    /// </summary>
    private void ProgramParameterLanguage_Changed(object sender, EventArgs e)
    {
      lock (m_ItemTextList)
      {
        m_ItemTextList.Clear();
      }
      MainLanguage.SetLanguage(PWApp.ProgramParameterLanguage.ValueFromString);

      if (m_MainWnd != null)
      {
        m_MainWnd.SetLanguage(MainLanguage);
      }

      foreach (QuaneVel.Classes.ViewModel.clsVMBaseUI window in m_WindowList)
      {
        window.UI.SetLanguage(MainLanguage);
      }
    }

    private void PWApp_RepresentationModeChanged(object sender, EventArgs e)
    {
      SetRepresentationMode();
    }

    /// <summary>
    /// Clears the cached catalogue and raises CatalogueChanged. Exceptions are reported here
    /// instead of reaching the code that raised the event.
    /// </summary>
    private void Action_ScanDeviceCatalogueEvent(object sender, JALREFEN.EventArgs.QuaneVelEventActionBaseArgs e)
    {
      try
      {
        PWUtil5.PWDebug.TraceIn();
        lock (m_LockCatalogueListObject)
        {
          m_CatalogueList = null;
        }
        if (CatalogueChanged != null)
        {
          CatalogueChanged(this, new EventArgs());
        }
        PWUtil5.PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWUtil5.PWDebug.ShowException(ex);
      }
    }

    #region IQuaneVelFrameConnector Members

    /// <summary>
    /// A new progress window is created for every call.
    /// </summary>
    JALREFEN.Interfaces.IQuaneVelWindow QuaneVel.Interfaces.IQuaneVelFrameConnector.GetProgressWindow(string id, string invokeid, EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> windowloadedcallback, string title, JALREFEN.Interfaces.IQuaneVelDescriptor src)
    {
      JALREFEN.Interfaces.IQuaneVelWindow result = new QuaneVel.Windows.wpfProgress(id, invokeid, windowloadedcallback, title, src);
      return (result);
    }

    /// <summary>
    /// The About dialog is used only for a UI-kernel source asking for AboutDlg; every other
    /// request gets the general dialog window.
    /// </summary>
    JALREFEN.Interfaces.IQuaneVelWindow QuaneVel.Interfaces.IQuaneVelFrameConnector.GetWindow(JALREFEN.Interfaces.IQuaneVelDescriptor source, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string uitypinfo, EventHandler<JALREFEN.EventArgs.QuaneVelEventWindowArgs> windowloadedcallback, JALREFEN.Interfaces.IQuaneVelControl pwctrl)
    {
      JALREFEN.Interfaces.IQuaneVelWindow result = null;
      if ((source is JALREFEN.Interfaces.IQuaneVelUIKernel) == true)
      {
        if (uityp == JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.AboutDlg)
        {
          result = new QuaneVel.Windows.wpfAbout(source);
        }
      }

      if (result == null)
      {
        result = new QuaneVel.Windows.wpfQuaneVelDialog(source, uityp, uitypinfo, windowloadedcallback, pwctrl);
      }
      return (result);
    }

    /// <summary>
    /// Always returns a new embedded container around the source, whatever the type.
    /// </summary>
    JALREFEN.Interfaces.IQuaneVelWindow QuaneVel.Interfaces.IQuaneVelFrameConnector.GetWindowControl(JALREFEN.Interfaces.IQuaneVelDescriptor source, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType uityp, string uitypinfo, JALREFEN.Interfaces.IQuaneVelControl pwctrl)
    {
      return new QuaneVel.Controls.ctrlEmbeddedWPFControlContainer(source, uityp, uitypinfo, pwctrl);
    }

    /// <summary>
    /// Starts from NO as the result; off the dispatcher thread it calls itself through
    /// Dispatcher.Invoke and returns that result.
    /// </summary>
    JALREFEN.Enumerations.QuaneVelEnumMessageReturn QuaneVel.Interfaces.IQuaneVelFrameConnector.ShowParameterChangedDialog()
    {
      JALREFEN.Enumerations.QuaneVelEnumMessageReturn result = JALREFEN.Enumerations.QuaneVelEnumMessageReturn.YESNOCANCEL_NO;
      if (GUIThreadInvokeRequired == true)
      {
        result = (JALREFEN.Enumerations.QuaneVelEnumMessageReturn)GUIThreadInvoke(new Func<JALREFEN.Enumerations.QuaneVelEnumMessageReturn>((this as QuaneVel.Interfaces.IQuaneVelFrameConnector).ShowParameterChangedDialog));
      }
      else
      {
        result = QuaneVel.Windows.wpfParameterChanged.FactoryShowDialog(MainWindow);
      }
      return result;
    }

    /// <summary>
    /// Ends the WPF application, which leads to OnExit.
    /// </summary>
    void QuaneVel.Interfaces.IQuaneVelFrameConnector.Shutdown()
    {
      Shutdown();
    }

    /// <summary>
    /// Off the dispatcher thread it calls itself through Dispatcher.Invoke. On the UI thread it
    /// runs ShowQuaneVelUi and catches any exception. Without an async result, errors other than
    /// user cancel are shown at once. With one, it completes with the window's Id, empty when there
    /// is no window, or with the caught exception.
    /// </summary>
    JALREFEN.Interfaces.IQuaneVelWindow QuaneVel.Interfaces.IQuaneVelFrameConnector.ShowWindow(PWUtil5.AsyncResult<string> result, string invokeid, JALREFEN.Interfaces.IQuaneVelDescriptor src, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType typ, string typinfo, JALREFEN.Interfaces.IQuaneVelControl ctrl)
    {
      JALREFEN.Interfaces.IQuaneVelWindow result1 = null;

      if (GUIThreadInvokeRequired == true)
      {
        result1 = (GUIThreadInvoke(new Func<PWUtil5.AsyncResult<string>, string, JALREFEN.Interfaces.IQuaneVelDescriptor, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, string, JALREFEN.Interfaces.IQuaneVelControl, JALREFEN.Interfaces.IQuaneVelWindow>((this as QuaneVel.Interfaces.IQuaneVelFrameConnector).ShowWindow), new object[] { result, invokeid, src, typ, typinfo, ctrl }) as JALREFEN.Interfaces.IQuaneVelWindow);
      }
      else
      {
        Exception resultexception = null;
        try
        {
          result1 = ShowQuaneVelUi(src, typ, typinfo, ctrl);
        }
        catch (Exception ex)
        {
          resultexception = ex;
        }

        if (result == null)
        {
          if (resultexception != null)
          {
            if ((resultexception is JALREFEN.Exceptions.QuaneVelExceptionUserCancel) == false)
            {
              QuaneVel.Classes.Helper.clsQuaneVelHelpers.ShowErrorMessage(PWApp.PWPO, "ShowUi Error", resultexception);
            }
          }
        }
        else
        {
          if (resultexception == null)
          {
            string resultid = "";
            if (result1 != null)
            {
              // The window must also implement IQuaneVelDescriptor for its Id to be read.
              resultid = ((JALREFEN.Interfaces.IQuaneVelDescriptor)result1).Id;
            }
            result.SetAsCompleted(resultid, false);
          }
          else
          {
            result.SetAsCompleted(resultexception, false);
          }
        }
      }
      return (result1);
    }
    /// <summary>
    /// Shows the progress dialog owned by MainWindow and returns whatever that dialog returns.
    /// </summary>
    object QuaneVel.Interfaces.IQuaneVelFrameConnector.ShowProgressDialog(QuaneVel.clsProgressWindowResources resources, Func<object[], AsyncCallback, object, IAsyncResult> beginaction, Func<IAsyncResult, object> endaction, Func<bool> cancelaction, object defresult, params object[] args)
    {
      object result = QuaneVel.Windows.wpfProgressInternal.FactoryShowDialog(MainWindow, resources, beginaction, endaction, cancelaction, defresult, args);
      return (result);
    }
    /// <summary>
    /// Shows the async-action dialog owned by MainWindow and returns its error flag.
    /// </summary>
    bool QuaneVel.Interfaces.IQuaneVelFrameConnector.ShowAsyncActionDialog(string title, System.Collections.ObjectModel.ReadOnlyCollection<JALREFEN.Interfaces.IQuaneVelAsyncActionProvider> actionlist)
    {
      bool error = QuaneVel.Windows.wpfAsyncAction.FactoryShowDialog(MainWindow, title, actionlist);
      return error;
    }
    /// <summary>
    /// Returns the node picked in the selection dialog under the given parent node.
    /// </summary>
    JALREFEN.Interfaces.IQuaneVelCatalogueNode QuaneVel.Interfaces.IQuaneVelFrameConnector.ShowSelectCatalogueNodeDialog(JALREFEN.Interfaces.IQuaneVelProjectNode parentcataloguenode)
    {
      JALREFEN.Interfaces.IQuaneVelCatalogueNode selectedNode = QuaneVel.Windows.wpfSelectCatalogueNode.FactoryShowDialog(MainWindow, parentcataloguenode);
      return (selectedNode);
    }
    /// <summary>
    /// Off the dispatcher thread it calls itself through Dispatcher.Invoke. On the UI thread
    /// MainWindow must be the main window, whose view model receives the source and the progress
    /// value.
    /// </summary>
    void QuaneVel.Interfaces.IQuaneVelFrameConnector.SetNonModalProgress(JALREFEN.Interfaces.IQuaneVelDescriptor src, float progressvalue, string progressstatetext)
    {
      if (GUIThreadInvokeRequired == true)
      {
        GUIThreadInvoke(new Action<JALREFEN.Interfaces.IQuaneVelDescriptor, float, string>((this as QuaneVel.Interfaces.IQuaneVelFrameConnector).SetNonModalProgress), new object[] { src, progressvalue, progressstatetext });
        return;
      }
      (MainWindow as QuaneVel.Windows.wpfMain).ViewModel.SetProgress(src, progressvalue);

    }
    /// <summary>
    /// A WPF Window opens modally with MainWindow as owner and returns true only for a DialogResult
    /// of true. Any other window runs through BeginShow and EndShow with a new GUID, giving false
    /// when BeginShow returns null.
    /// </summary>
    bool QuaneVel.Interfaces.IQuaneVelFrameConnector.ShowDialog(JALREFEN.Interfaces.IQuaneVelWindow pwwnd)
    {
      bool result = false;
      if (pwwnd is System.Windows.Window)
      {
        System.Windows.Window wnd = (System.Windows.Window)pwwnd;
        wnd.Owner = MainWindow;
        if (wnd.ShowDialog() == true)
        {
          result = true;
        }
      }
      else
      {
        IAsyncResult iar = pwwnd.BeginShow(PWUtil5.clsGuid.GetGuid(false), null, null);
        if (iar != null)
        {
          result = pwwnd.EndShow(iar);
        }
      }
      return result;
    }

    /// <summary>
    /// A constant identifier handed to the frame through the connector interface.
    /// </summary>
    string QuaneVel.Interfaces.IQuaneVelFrameConnector.SingleMutexId
    {
      get { return "{1DBFB91C-6069-4AF7-84C9-DC6EFDEBEFFA}"; }
    }

    /// <summary>
    /// Reads and writes the state on MainWindow, which must be the main window type for the cast to
    /// work.
    /// </summary>
    JALREFEN.Enumerations.QuaneVelEnumWindowState QuaneVel.Interfaces.IQuaneVelFrameConnector.MainWindowState
    {
      get
      {
        return (MainWindow as QuaneVel.Windows.wpfMain).WindowState;
      }
      set
      {
        (MainWindow as QuaneVel.Windows.wpfMain).WindowState = value;
      }
    }
    #endregion

    #region ICatalogueItemUI Members

    /// <summary>
    /// Catalogue texts come from the "CatalogueItemUI" section with the enum Description as
    /// fallback; unlike GetString they are not cached.
    /// </summary>
    string PWUtil.WPF.Interfaces.ICatalogueItemUI.GetString(PWUtil.WPF.Interfaces.enumCatalogueItemText item, params string[] fillitems)
    {
      return MainLanguage.GetString("CatalogueItemUI", item.ToString(), PWUtil5.EnumExtension.GetDescription(item), fillitems);
    }

    /// <summary>
    /// Maps the catalogue text to the enumItemText of the same name. If no such member exists, the
    /// enum name itself is shown as the message and textitems are not used.
    /// </summary>
    PWUtil.WPF.Interfaces.enumMsgBoxResult PWUtil.WPF.Interfaces.ICatalogueItemUI.MessageBox(PWUtil.WPF.Interfaces.enumCatalogueItemText text, PWUtil.WPF.Interfaces.enumMsgBoxButtons buttons, params string[] textitems)
    {
      enumItemText num = PWUtil5.ToolFunctions.ParseEnum<enumItemText>(text.ToString(), enumItemText.NotDefined);
      if (num == enumItemText.NotDefined)
      {
        return MessageBox(text.ToString(), buttons);
      }
      else
      {
        return MessageBox(num, buttons, textitems);
      }
    }

    /// <summary>
    /// Hands catalogue code the same kernel object that PWApp uses.
    /// </summary>
    JALREFEN.Interfaces.IQuaneVelUIKernel2 PWUtil.WPF.Interfaces.ICatalogueItemUI.UIKernel
    {
      get
      {
        return PWApp.PWPO;
      }
    }

    Window PWUtil.WPF.Interfaces.ICatalogueItemUI.MainWindow
    {
      get
      {
        return (MainWindow);
      }
    }
    #endregion

    /// <summary>
    /// A project rename adds the new project name to the recent files; an empty name is ignored,
    /// and exceptions are reported here instead of reaching the project.
    /// </summary>
    private void Project_NameChangeEvent(object sender, JALREFEN.EventArgs.QuaneVelEventBaseArgs e)
    {
      try
      {
        PWUtil5.PWDebug.TraceIn();
        string val = PWApp.SOLRIREL.Project.Name;
        if (string.IsNullOrEmpty(val) == false)
        {
          (System.Windows.Application.Current as TorneRo.App).AddRecentFile(val);
        }
        PWUtil5.PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWUtil5.PWDebug.ShowException(ex);
      }
    }

    /// <summary>
    /// Startup handler that refreshes the DevExpress theme name, the same step OnStartup takes
    /// before creating windows.
    /// </summary>
    private void OnAppStartup_UpdateThemeName(object sender, StartupEventArgs e)
    {
      ApplicationThemeHelper.UpdateApplicationThemeName();
    }

  }
}
