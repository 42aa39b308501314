/*
 * A base view model for catalogue lists. It keeps its search state in a clsFilterSettings object,
 * and every instance built with the same non-empty key shares that object through a static
 * dictionary, so a view opened again gets back its filters and search text. InitializeData must
 * run before any search produces results. It marks the data as initialized and calls SearchItems
 * on the settings. ISearch.SearchItems builds a new list from the application's catalogue list,
 * passed through the virtual GetCatalogueAllList, and gives it to the settings on the GUI thread.
 * The constructor subscribes to the application's CatalogueChanged event to force a reload, and
 * Dispose unsubscribes. The commands walk the visual tree from the clicked element to open column
 * filter popups or row popups, or they ask for confirmation before starting a device catalogue
 * scan.
 */
using PWUtil5;
using PWUtil.WPF.Classes.GridControl;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil.WPF.Classes.Data;
using PWUtil.WPF.Interfaces;
using System;
using System.Collections.Generic;
using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Interfaces.Data;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;
using PWUtil.WPF.Controls;
using PWUtil.WPF.Interfaces.Parser;
using JALREFEN.Interfaces;
using PWUtil.WPF.Classes.General.Troubleshooting;

namespace QuaneVel.Classes.ViewModel
{
    /// <summary>
    /// This class is used to show items in DeviceCatalog und UnitCatalol.
    /// </summary>
    public abstract class clsVMDeviceCatalogBase : clsVMBaseUI, ISearchCatalogue
    {
        #region constants

        //the settings store the DataGrid settings in a section
        const string CLNGSECTION = "ctrlDeviceCatalogueBase";

        #endregion constants

        /// <summary>
        /// Store the filter settings for each UI and if the UI is opend a second times (e.g. from catalogue admin and offline topology)
        /// the search settings are remembered.
        /// The key is the hash value of the Current-Directory of each frame.
        /// </summary>
        static Dictionary<string, clsFilterSettings> m_FilterList = new Dictionary<string, clsFilterSettings>();


        /// <summary>
        /// This may be the same instance that other views on the same key use, so changes to its
        /// search text, filters and list show up there too.
        /// </summary>
        private clsFilterSettings m_FilterSettings;
        /// <summary>
        /// ISearch.SearchItems does nothing while this is false.
        /// </summary>
        private bool m_InitializeDataCalled = false;

        public bool IsRefreshCatalogueAllowed { get; protected set; } = true;

        public clsVMDeviceCatalogBase(ICatalogueItemUI catalogueitemui, IQuaneVelUpdatePackage updatepackage, bool iscatalogueadmin, string hashkey)
        {
            m_CatalogueItemUI = catalogueitemui;
            UpdatePackage = updatepackage;
            m_IsCatalogueAdmin = iscatalogueadmin;

            // A null or empty key gives settings that belong to this instance alone and are never
            // stored in the dictionary.
            if (!String.IsNullOrEmpty(hashkey))
            {
                // The dictionary is static and shared by all instances, so the lookup and insert
                // take the same lock as the check in Dispose.
                lock (m_FilterList)
                {
                    if (m_FilterList.ContainsKey(hashkey))
                    {
                        m_FilterSettings = m_FilterList[hashkey];
                    }
                    else
                    {
                        m_FilterSettings = new clsFilterSettings();
                        // IsCatalogueAdmin is only set when the settings are created. A later
                        // instance on the same key keeps the flag of the first one, whatever it
                        // passes.
                        m_FilterSettings.IsCatalogueAdmin = iscatalogueadmin;
                        m_FilterList[hashkey] = m_FilterSettings;
                    }
                }
            }
            else
            {
                m_FilterSettings = new clsFilterSettings();
                m_FilterSettings.IsCatalogueAdmin = iscatalogueadmin;
            }

            CommandColumnPopup = new clsCommand(CommandColumnPopup_Action);
            CommandNodePopup = new clsCommand(CommandNodePopup_Action);
            CommandRefreshDeviceCatalogue = new clsCommand(CommandRefreshDeviceCatalogue_Action);

            ((TorneRo.App)Application.Current).CatalogueChanged += App_CatalogueChanged;
        }

        protected override bool Dispose(bool disposing)
        {
            // Settings made for a non-empty key stay in the private dictionary, so only the list
            // of settings made for an empty key is cleared here.
            if (disposing)
            {
                ((TorneRo.App)Application.Current).CatalogueChanged -= App_CatalogueChanged;
                // The list belongs to the settings, which may be shared, so it is only cleared
                // when the settings are not kept for other views on the same key.
                lock (m_FilterList)
                {
                    if (!m_FilterList.ContainsValue(m_FilterSettings))
                        m_FilterSettings.CatalogueList.Clear();
                }
            }
            // This runs whether or not disposing is true, and it also runs on settings shared with
            // other views on the same key. Those views then have no search helper until
            // SetSearchHelper is called again.
            m_FilterSettings.SearchHelper = null;
            return base.Dispose(disposing);
        }

        /// <summary>
        /// It is kept only so that ISearchCatalogue.DataGrid can return it.
        /// </summary>
        EnhancedDataGrid m_DataGrid = null;
        public void SetDataGrid(EnhancedDataGrid datagrid)
        {
            m_DataGrid = datagrid;
        }

        /// <summary>
        /// Initialize the recent created catalogue. Call after all the values required for the
        /// calcualtion are set
        /// </summary>
        public void InitializeData(bool force = false)
        {
            // Without force, only the first call reloads. App_CatalogueChanged passes true so that
            // later catalogue changes reload as well.
            if (force || !m_InitializeDataCalled)
            {
                ReloadCatalogue();
            }
        }

        protected void ReloadCatalogue()
        {
            // The flag is set before the search starts, because ISearch.SearchItems returns
            // without doing anything while it is false.
            m_InitializeDataCalled = true;
            m_FilterSettings.SearchItems();
        }


        /// <summary>
        /// Derived classes may override this to change the full catalogue list before it is
        /// searched; by default it is passed through unchanged.
        /// </summary>
        protected virtual List<clsVMCatalogueNodeItem> GetCatalogueAllList(List<clsVMCatalogueNodeItem> list)
        {
            return list;
        }

        protected bool IsCatalogueAdmin
        {
            get
            {
                return m_IsCatalogueAdmin;
            }
        }

        public bool IsSorted => true;


        public string AdditionalInfo
        {
            get
            {
                return m_FilterSettings.AdditionalInfo;
            }
        }

        public ObservableCollection<clsVMCatalogueNodeItem> CatalogueList
        {
            get
            {
                return m_FilterSettings.CatalogueList;
            }
        }

        public ICommand CommandColumnPopup { get; private set; }
        public ICommand CommandNodePopup { get; private set; }
        public ICommand CommandRefreshDeviceCatalogue { get; private set; }

        private float m_Progress = 0f;
        public float Progress
        {
            get
            {
                return m_Progress;
            }
            set
            {
                if (m_Progress != value)
                {
                    // A change from or to zero or below is a full update: it raises
                    // ProgressVisible and resets the baseline. Other changes only pump the
                    // dispatcher.
                    bool fullupdate = false;
                    if (m_Progress <= 0f || value <= 0f)
                        fullupdate = true;

                    m_Progress = value;
                    OnPropertyChanged("Progress");

                    if (fullupdate)
                    {
                        m_ProgressOld = m_Progress;
                        OnPropertyChanged("ProgressVisible");
                    }
                    else
                    {
                        // The dispatcher is pumped only when progress has risen more than 5 above
                        // the last baseline. For example, from 0 to 2 is a full update with
                        // baseline 2; going to 6 does nothing; going to 7.5 pumps and sets the
                        // baseline to 7.5.
                        if (m_Progress > m_ProgressOld + 5f)
                        {
                            m_ProgressOld = m_Progress;
                            // An empty action invoked at Background priority makes the dispatcher
                            // first process pending work of higher priority, such as rendering, so
                            // the bar can redraw during a long run on the GUI thread.
                            Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Background, new Action(() => { }));
                        }
                    }
                }
            }        
        }
        float m_ProgressOld = 0f;

        public bool ProgressVisible
        {
            get
            {
                // Only positive values show the bar.
                return m_Progress>0f;
            }
        }

        private clsVMCatalogueNodeItem m_SelectedItem;

        public clsVMCatalogueNodeItem SelectedItem
        {
            get
            {
                return m_SelectedItem;
            }
            set
            {
                // This raises the notice even when the same item is set again.
                m_SelectedItem = value;
                OnPropertyChanged("SelectedItem");
            }
        }

        private ICatalogueItemUI m_CatalogueItemUI = null;
        public IQuaneVelUpdatePackage UpdatePackage { get;  private set;}
        

        private void CommandColumnPopup_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                // The original parameter stays the anchor for the popup. The walk below starts
                // from it to find the column header.
                UIElement relativeElement = parameter as UIElement;
                DependencyObject ht = (DependencyObject)parameter;
                while ((ht != null) && (!(ht is DataGridColumnHeader)))
                {
                    ht = VisualTreeHelper.GetParent(ht);
                }
                DataGridColumnHeader column = ht as DataGridColumnHeader;

                // The search goes on from the header, so the grid is only found if it is an
                // ancestor of the header. If no header was found, ht is already null and nothing
                // happens.
                while ((ht != null) && (!(ht is EnhancedDataGrid)))
                {
                    ht = VisualTreeHelper.GetParent(ht);
                }
                EnhancedDataGrid datagrid = ht as EnhancedDataGrid;
                if (datagrid != null)
                {
                    string colname = DataGridUtil.GetName(column.Column);
                    enumCatalogueNodeColumn enumcolname;
                    // The column name must equal an enumCatalogueNodeColumn member name exactly,
                    // since ignoreCase is false.
                    if (!Enum.TryParse(colname, false, out enumcolname))
                    {
                        ((TorneRo.App)Application.Current).MessageBox("Internal error colname <" + colname + "> not defined!");
                    }
                    else
                    {
                        clsVMCatalogueNodeItem.FactoryShowColumnPopup(m_CatalogueItemUI, m_FilterSettings, relativeElement, datagrid, enumcolname);
                    }
                }
                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }

        private void CommandNodePopup_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                FrameworkElement element = parameter as FrameworkElement;
                if (element != null)
                {
                    DependencyObject ht = (DependencyObject)parameter;
                    // The walk stops at the first cell or header, whichever comes first. Only a
                    // cell leads on to its row and changes the selection.
                    while ((ht != null) && (!(ht is DataGridCell) && !(ht is DataGridColumnHeader)))
                    {
                        ht = VisualTreeHelper.GetParent(ht);
                    }
                    if (ht is DataGridCell)
                    {
                        while ((ht != null) && !(ht is DataGridRow))
                        {
                            ht = VisualTreeHelper.GetParent(ht);
                        }
                        if (ht != null && ((DataGridRow)ht).Item is clsVMCatalogueNodeItem)
                        {
                            SelectedItem = ((DataGridRow)ht).Item as clsVMCatalogueNodeItem;
                        }
                    }

                    // A click outside any catalogue row, such as on a header, still opens the
                    // popup for the item selected before.
                    if (SelectedItem != null)
                    {
                        // The second argument is true for catalogue admin views or when an update
                        // package was given.
                        SelectedItem.ShowPopup(element, m_IsCatalogueAdmin || this.UpdatePackage != null);
                    }
                }

                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }

        private void App_CatalogueChanged(object sender, EventArgs e)
        {
            try
            {
                PWDebug.TraceIn();

                // force makes the reload run even though the data was already initialized.
                InitializeData(true);

                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }

        private void CommandRefreshDeviceCatalogue_Action()
        {
            try
            {
                PWDebug.TraceIn();

                // The scan starts only after the user confirms with OK. Each request gets a new
                // GUID and passes no callback or state.
                if (((TorneRo.App)Application.Current).MessageBox(TorneRo.enumItemText.MsgRefreshDeviceCatalogue, enumMsgBoxButtons.OkCancel) == enumMsgBoxResult.Ok)
                {
                    PWApp.SOLRIRELAction.BeginScanDeviceCatalogue(clsGuid.GetGuid(false), null, null);
                }

                PWDebug.TraceOut();
            }
            catch (Exception x)
            {
                PWDebug.ShowException(x);
            }
        }

        #region --- ISearch ---

        bool ISearch.IsResetAllButtonVisible => true;

        void ISearch.ResetAllFilters()
        {
            // Clearing through the SearchText property raises SearchTextChanged if there was text
            // before.
            m_FilterSettings.ResetAllFilters();
            SearchText = "";
        }

        void ISearch.SetSearchHelper(clsSearchHelper searchhelper)
        {
            m_FilterSettings.SearchHelper = searchhelper;
            // A new helper triggers an immediate search through the settings.
            m_FilterSettings.SearchItems();
        }

        void ISearch.SearchItems(bool backgroundsearch)
        {
            // Before InitializeData has run, searches are ignored.
            if (m_InitializeDataCalled)
            {
                List<clsVMCatalogueNodeItem> newlist =  clsVMCatalogueNodeItem.FactorySearchItems(m_CatalogueItemUI, m_FilterSettings
                                                                                                           , this, UpdatePackage
                                                                                                           , GetCatalogueAllList(((TorneRo.App)Application.Current).GetCatalogueList()), backgroundsearch);
                // A null list means no update, and the current selection is kept.
                if (newlist != null)
                {
                    // The selection is cleared first. RefreshList is only queued with BeginInvoke,
                    // so CatalogueList may still hold the old items when AdditionalInfo is
                    // announced.
                    this.SelectedItem = null;
                    ((TorneRo.App)Application.Current).GuiThreadBeginInvoke(new Action<List<clsVMCatalogueNodeItem>>(m_FilterSettings.RefreshList), newlist);

                    OnPropertyChanged("AdditionalInfo");
                }
            }
        }

        public string SearchText
        {
            get
            {
                return m_FilterSettings.SearchText;
            }
            set
            {
                // The value is written into the possibly shared settings. SearchTextChanged fires
                // only on a real change, and the setter does not start a search itself.
                if (m_FilterSettings.SearchText != value)
                {
                    m_FilterSettings.SearchText = value;
                    OnPropertyChanged("SearchText");
                    if (SearchTextChanged != null)
                    {
                        SearchTextChanged(this, new System.EventArgs());
                    }
                }
            }
        }

        public event EventHandler SearchTextChanged;

        EnhancedDataGrid ISearchCatalogue.DataGrid => m_DataGrid;

        bool m_IsCatalogueAdmin = false;
        #endregion --- ISearch ---
    }
}
