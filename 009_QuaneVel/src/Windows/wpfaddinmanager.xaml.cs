/*
 * Shows a modal add-in manager dialog built around a clsVMAddinManager view model.
 * FactoryShowDialog creates the window and view model, restores the saved window position, blocks
 * in ShowDialog, then saves grid layout and window position. The window hooks bind the view model
 * and search control when the handle is created, load data after the first render and dispose the
 * view model when closed.
 */
using System.Windows;
using QuaneVel.Classes.ViewModel;
using TorneRo;
using PWUtil5;
using PWUtil.WPF.Classes.General;

namespace QuaneVel.Windows
{
	public partial class wpfAddinManager : PWUtil.WPF.Windows.wndBaseWpf
	{
		private clsVMAddinManager m_ViewModel;

		public static void FactoryShowDialog(Window parent)
		{
			wpfAddinManager wnd = new wpfAddinManager();
			// The view model is set before ShowDialog so OnSourceInitialized, which runs while
			// showing, finds it; a window built without the factory keeps it null and skips every
			// view-model step.
			wnd.m_ViewModel = new clsVMAddinManager();
			wnd.m_ViewModel.SetDataGrid(wnd.gridData);

			wnd.Owner = parent;
			clsWindowHelper.RestorePosition(((App)Application.Current).PWApp.PWPO, wnd, true, true, "", "");
			wnd.ShowDialog();
			
			// The grid layout is saved under the same key name that OnSourceInitialized restores
			// from.
			wnd.gridData.SaveToRegistry(wnd.m_ViewModel.PWApp.PWPO.SystemInformation.KeySettings, typeof(clsVMDeviceCatalogAdmin).Name);			
			clsWindowHelper.SavePosition(((App)Application.Current).PWApp.PWPO, wnd, "");
		}

		public wpfAddinManager()
		{
			InitializeComponent();

			AddTranslateControl(this);
			AddTranslateControl(gridData);
			AddTranslateControl(btOK);
			AddTranslateControl(ctrlSearch);

			SetLanguage(((App)Application.Current).MainLanguage);
		}

		#region Methods
		protected override void OnSourceInitialized(System.EventArgs e)
		{
			DataContext = m_ViewModel;

			PWUtil.WPF.Classes.General.clsWindowHelper.RemoveIcon(this);
			PWUtil.WPF.Classes.General.clsWindowHelper.RemoveMinimizeButton(this);

			if (m_ViewModel != null)
			{
				ctrlSearch.SetSearchInterface(m_ViewModel);
				gridData.RestoreFromRegistry(m_ViewModel.PWApp.PWPO.SystemInformation.KeySettings, typeof(clsVMDeviceCatalogAdmin).Name);
			}
		}

		protected override void OnContentRendered(System.EventArgs e)
		{
			base.OnContentRendered(e);
			if (m_ViewModel != null)
			{
				m_ViewModel.InitializeData(false);
			}
		}

		protected override void OnClosed(System.EventArgs e)
		{
			base.OnClosed(e);
			if (m_ViewModel != null)
			{
				m_ViewModel.Dispose();
			}
		}
		#endregion

		#region Events
		private void btOK_Click(object sender, RoutedEventArgs e)
		{
			Close();
		}
		#endregion
	}
}
