using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;

using PWUtil.WPF.Controls;
using QuaneVel.Classes.Data;

namespace QuaneVel.Controls
{
    /// <summary>
    /// Interaction logic for ctrlButtonUpdatesAvailable.xaml
    /// </summary>
    public partial class ctrlButtonUpdatesAvailable : QuaneVel.Controls.ctrlBaseUIWpfAdditionalButton, INotifyPropertyChanged
    {
        /// <summary>
        /// Kept in a field so that Dispose removes the same delegate instance that was added.
        /// </summary>
        private EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> m_DlgUpdateInfoChanged;
        private JALREFEN.Interfaces.IQuaneVelUpdateManager2 m_UpdateManager;
        /// <summary>
        /// Keyed by package id. Rebuilt from the update manager's package list on each refresh.
        /// </summary>
        private Dictionary<string, clsVMStartupUiUpdateItem> m_PackageList = new Dictionary<string, clsVMStartupUiUpdateItem>();

        public ctrlButtonUpdatesAvailable():base()
        {
            InitializeComponent();
            // Translate
            this.AddTranslateControl(this.btShowUpdates);
            this.SetLanguage(((TorneRo.App)System.Windows.Application.Current).MainLanguage);

            // Get update manager
            m_DlgUpdateInfoChanged = new EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs>(Updatemanager_UpdateInfoChanged);
            TorneRo.App app = (TorneRo.App)System.Windows.Application.Current;
            // The "as" cast yields null when the update manager does not implement
            // IQuaneVelUpdateManager2. No events are then subscribed and UpdateCount stays 0.
            m_UpdateManager = ((JALREFEN.Interfaces.IQuaneVelKernel)app.PWApp.SOLRIREL).UpdateManager as JALREFEN.Interfaces.IQuaneVelUpdateManager2;
            if (m_UpdateManager != null)
            {
                m_UpdateManager.UpdateInfoChanged += m_DlgUpdateInfoChanged;
                UpdatePackageList();
            }

            // Set the data context to this
            // The class implements INotifyPropertyChanged interface
            this.DataContext = this;
        }
        protected override bool Dispose(bool disposing)
        {
            if (disposing)
            {
                // Unsubscribing drops the update manager's reference to this control.
                if (m_UpdateManager != null && m_DlgUpdateInfoChanged != null)
                {
                    m_UpdateManager.UpdateInfoChanged -= m_DlgUpdateInfoChanged;
                    m_DlgUpdateInfoChanged = null;
                }
            }
            return base.Dispose(disposing);
        }

        private void UpdatePackageList()
        {

            if (m_UpdateManager != null)
            {
                var pl = m_UpdateManager.UpdatePackageList;
                // A null or empty package list leaves the dictionary empty and UpdateCount at 0.
                m_PackageList.Clear();
                if (pl != null && pl.Count > 0)
                {
                    List<PWUtil.WPF.Classes.ViewModel.clsVMCatalogueNodeItem> catalist = ((TorneRo.App)System.Windows.Application.Current).GetCatalogueList();
                    List<PWUtil.WPF.Classes.ViewModel.clsVMCatalogueNodeItem> uplist = new List<PWUtil.WPF.Classes.ViewModel.clsVMCatalogueNodeItem>();
                    // Filter entries with update available
                    foreach (var item in catalist)
                    {
                        if (item.InstallState == PWUtil.WPF.Classes.ViewModel.enumCatalogueNodeInstallState.eUpdateAvailable)
                            uplist.Add(item);
                    }
                    // Only catalogue nodes with an update available contribute packages.
                    if (uplist.Count > 0)
                    {
                        // Check if all current available packages are listed and addit
                        foreach (var up in pl)
                        {
                            foreach (var item in uplist)
                            {
                                // A package is listed only if a node with an available update
                                // refers to it by Id. The cast throws InvalidCastException for a
                                // node not implementing IQuaneVelCatalogueNode3.
                                if (((JALREFEN.Interfaces.IQuaneVelCatalogueNode3)item.UpdateCatalogueNode).UpdatePackage.Id == up.Id)
                                {
                                    // Already listed ids are skipped, since Add would throw
                                    // ArgumentException on a duplicate key.
                                    if (m_PackageList.ContainsKey(up.Id))
                                        break;
                                    m_PackageList.Add(up.Id, new clsVMStartupUiUpdateItem(up));
                                    break;
                                }
                            }
                        }
                    }
                    
                }
                // Set visibility and update
                this.UpdateCount = m_PackageList.Count;
                // Names are passed explicitly; otherwise CallerMemberName would supply
                // "UpdatePackageList".
                OnPropertyChanged("UpdateCount");
                OnPropertyChanged("UpdateCountStr");
            }
        }

        public int UpdateCount { get; private set; }

        public string UpdateCountStr
        {
            get
            {
                // Caps the label at two digits, e.g. 42 gives "42" and 150 gives ">99".
                if (UpdateCount < 100)
                    return UpdateCount.ToString();
                else
                    return ">99";
            }
        }

        /// <summary>
        /// Exactly one package is installed directly through its command. Zero or several packages
        /// open the update list.
        /// </summary>
        private void btShowUpdates_Click(object sender, RoutedEventArgs e)
        {
            // Check if we have exactly one package to update
            // Install this package and do not show the update overview dialog
            if (m_PackageList.Count == 1)
            {
                // Jup, we have exactly one
                m_PackageList.First().Value.Command.Execute(null);

            }
            else
            {
                ((TorneRo.App)System.Windows.Application.Current).ShowFullscreenUi(typeof(ctrlUIUpdateList), null);
            }
        }

        /// <summary>
        /// The rebuild is queued on the GUI thread because it raises property changes read by
        /// bindings.
        /// </summary>
        private void Updatemanager_UpdateInfoChanged(object sender, JALREFEN.EventArgs.QuaneVelEventBaseArgs e)
        {
            ((TorneRo.App)System.Windows.Application.Current).GuiThreadBeginInvoke(new Action(UpdatePackageList));
        }

        protected void OnPropertyChanged([System.Runtime.CompilerServices.CallerMemberName] string propertyName = "")
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
