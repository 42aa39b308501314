/*
 * Modal dialog for picking a catalogue node under a given project node. FactoryShowDialog turns
 * off main-window progress, builds the view model with the dialog's close action, restores the
 * saved window position and shows the dialog; on OK it returns the selected item's catalogue node,
 * otherwise null. It then saves the grid sort order and window position, and the finally block
 * turns progress back on even if an exception occurs. Binding, search setup and sort restore wait
 * until the handle exists, and data loads after the first render.
 */
using System;
using System.Windows;
using System.Windows.Automation;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media.Animation;
using System.Windows.Media.Effects;
using System.Windows.Media.Media3D;
using System.Windows.Media.TextFormatting;
using System.Windows.Shell;

using QuaneVel.Classes.ViewModel;

using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using JALREFEN.Intern.Interfaces;

using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Classes.GridControl;
using System.Linq;

namespace QuaneVel.Windows
{
    /// <summary>
    /// dialog used to add new devices
    /// </summary>
    public partial class wpfSelectCatalogueNode : PWUtil.WPF.Windows.wndBaseWpf
    {
        /// <summary>
        /// Set by FactoryShowDialog before ShowDialog; OnSourceInitialized and the event handlers
        /// depend on it, so it is null if the window is only constructed.
        /// </summary>
        clsVMSelectCatalogueNodeUI m_Viewmodel;

        public static IQuaneVelCatalogueNode FactoryShowDialog(Window parent, IQuaneVelProjectNode parentnode)
        {
            IQuaneVelCatalogueNode RetVal = null;
            TorneRo.App Quanevelapp = (TorneRo.App)Application.Current;

            //disable catalogue window
            Quanevelapp.MainWindowProgressEnabled = false;
            try
            {
                wpfSelectCatalogueNode dlg = new wpfSelectCatalogueNode();
                // CloseUI is handed to the view model, so the view model can also end the dialog
                // with a true result.
                dlg.m_Viewmodel = new clsVMSelectCatalogueNodeUI((PWUtil.WPF.Interfaces.ICatalogueItemUI)Application.Current, parentnode, dlg.CloseUI);
                dlg.Owner = parent;

                // Restore window postion from previous session
                clsWindowHelper.RestorePosition(Quanevelapp.PWApp.PWPO, dlg, true, true, "", "");

                // A node is returned only after an OK close with a selected item; Cancel or no
                // selection leaves RetVal null.
                if (dlg.ShowDialog() == true)
                {
                    if (dlg.m_Viewmodel.SelectedItem != null)
                        RetVal = dlg.m_Viewmodel.SelectedItem.CatalogueNode;
                }

                // Save sort order in registry
                dlg.gridData.SaveToRegistry(((IQuaneVelUIKernel)dlg.m_Viewmodel.PWApp.PWPO).SystemInformation.KeySettings, nameof(clsVMDeviceCatalogAdmin));

                // Save window postion
                clsWindowHelper.SavePosition(Quanevelapp.PWApp.PWPO, dlg, "");

                //bring QuaneVel to front
                if (parent != null)
                    clsWPFWindowHelper.BringWindowToFront(parent);
            }
            catch (Exception ex)
            {
                // Rethrows the exception; the finally block re-enables main-window progress either
                // way.
                throw ex;
            }
            finally
            {
                //enable catalogue window
                Quanevelapp.MainWindowProgressEnabled = true;
            }

            return RetVal;
        }

        /// <summary>
        /// constructor
        /// </summary>
        public wpfSelectCatalogueNode()
        {
            InitializeComponent();

            AddTranslateControl(this);
            AddTranslateControl(ctrlSearch);
            AddTranslateControl(gridData);
            AddTranslateControl(btOK);
            AddTranslateControl(btCancel);
            SetLanguage(((TorneRo.App)Application.Current).MainLanguage);
        }

        /// <summary>
        /// callback on window handle created
        /// </summary>
        /// <param name="e"></param>
        protected override void OnSourceInitialized(EventArgs e)
        {
            // The view model is bound here rather than in the constructor, because
            // FactoryShowDialog assigns it only after construction.
            DataContext = m_Viewmodel;

            // The sort order is restored under the clsVMDeviceCatalogAdmin name, the same key that
            // SaveToRegistry uses in FactoryShowDialog.
            ctrlSearch.SetSearchInterface(m_Viewmodel);

            clsWindowHelper.RemoveIcon(this);
            clsWindowHelper.RemoveMinimizeButton(this);

            // Restore user defined sort order
            gridData.RestoreFromRegistry(((IQuaneVelUIKernel)m_Viewmodel.PWApp.PWPO).SystemInformation.KeySettings, nameof(clsVMDeviceCatalogAdmin));
        }

        /// <summary>
        /// callback on window rendered
        /// </summary>
        /// <param name="e"></param>
        protected override void OnContentRendered(EventArgs e)
        {
            // The data is loaded only after the content has first rendered.
            base.OnContentRendered(e);

            // initialise data
            m_Viewmodel.InitializeData(false);
        }

        /// <summary>
        /// close window
        /// </summary>
        private void CloseUI()
        {
            // Shared by OK and the view model; a true DialogResult lets FactoryShowDialog read the
            // selection.
            DialogResult = true;
            Close();
        }

        #region [ Events the user can interract with ]

        /// <summary>
        /// callback close dialog with OK
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btOK_Click(object sender, RoutedEventArgs e)
        {
            CloseUI();
        }

        /// <summary>
        /// callback add device to be added
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void gridData_PreviewMouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // Only double-clicks from a DataGrid run the view model's add command, which is called
            // with no parameter.
            if (sender is DataGrid)
                m_Viewmodel.CommandAddDevice.Execute(null);
        }
        #endregion
    }
}
