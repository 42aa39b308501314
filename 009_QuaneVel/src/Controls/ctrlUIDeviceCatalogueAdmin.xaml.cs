/*
 * Shows the device catalogue in a sortable grid with a search box, and lets the user tick items by
 * Ctrl+left click or the Space key. The constructor links the grid to the view model and registers
 * controls for translation. When an update package is supplied, it hides two grid columns and
 * hands the view model's install command to the search control. OnLoaded turns off the main
 * window's progress display, connects the search box, restores the grid layout from the registry
 * and loads the data. Dispose undoes this in reverse: it turns progress back on, saves the layout
 * under the same key, disconnects search and releases the view model.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using QuaneVel.Classes.ViewModel;
using PWUtil.WPF.Classes.GridControl;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil.WPF.Interfaces;
using JALREFEN.Interfaces;

namespace QuaneVel.Controls;

public partial class ctrlUIDeviceCatalogueAdmin : ctrlBaseUIChildContentWpf
{
  private clsVMDeviceCatalogAdmin m_ViewModel;

  /// <summary>
  /// The base class receives the new view model, and the constructor then reads it back as the
  /// concrete type into m_ViewModel.
  /// </summary>
  public ctrlUIDeviceCatalogueAdmin(ICatalogueItemUI catalogueitemui, IQuaneVelUpdatePackage updatepackage) : base((clsVMUIChildContentBase)new clsVMDeviceCatalogAdmin(catalogueitemui, updatepackage))
  {
    InitializeComponent();
    m_ViewModel = (clsVMDeviceCatalogAdmin)base.ViewModel;
    gridData.RestoreSort = true;
    ((clsVMDeviceCatalogBase)base.ViewModel).SetDataGrid(gridData);
    AddTranslateControl((ContentControl)this);
    AddTranslateControl(ctrlSearch);
    AddTranslateControl((DataGrid)gridData);
    AddTranslateControl((ContentControl)btRefreshDeviceCatalog);
    SetLanguage(((TorneRo.App)Application.Current).MainLanguage);
    // In update-package mode the grid's second and fourth columns are collapsed, and the search
    // control also gets the install-package command.
    if (updatepackage != null)
    {
      ((DataGrid)gridData).Columns[1].Visibility = Visibility.Collapsed;
      ((DataGrid)gridData).Columns[3].Visibility = Visibility.Collapsed;
      ctrlSearch.SetInstallPackageCommand(m_ViewModel.CommandInstallPackage);
    }
  }

  /// <summary>
  /// Uses the running application as the catalogue item UI and passes no update package, so every
  /// column stays visible.
  /// </summary>
  public ctrlUIDeviceCatalogueAdmin()
      : this((ICatalogueItemUI)Application.Current, (IQuaneVelUpdatePackage)null)
  {
  }

  protected override bool Dispose(bool disposing)
  {
    if (disposing)
    {
      ((TorneRo.App)Application.Current).MainWindowProgressEnabled = true;
      // m_ViewModel is cleared after disposal, so a second Dispose call skips this block.
      if (m_ViewModel != null)
      {
        // Saved under the view model's type name, which is the same key OnLoaded restores from, so
        // layout changes carry over between sessions.
        gridData.SaveToRegistry(((IQuaneVelUIKernel)m_ViewModel.PWApp.PWPO).SystemInformation.KeySettings, typeof(clsVMDeviceCatalogAdmin).Name);
        ctrlSearch.SetSearchInterface((ISearch)null);
        m_ViewModel.Dispose();
        m_ViewModel = null;
      }
    }

    return base.Dispose(disposing);
  }

  protected override void OnLoaded()
  {
    base.OnLoaded();
    ((TorneRo.App)Application.Current).MainWindowProgressEnabled = false;
    if (m_ViewModel != null)
    {
      ctrlSearch.SetSearchInterface((ISearch)(object)m_ViewModel);
      gridData.RestoreFromRegistry(((IQuaneVelUIKernel)m_ViewModel.PWApp.PWPO).SystemInformation.KeySettings, typeof(clsVMDeviceCatalogAdmin).Name);
      // Data is loaded only after the search interface and saved layout are in place.
      m_ViewModel.InitializeData(false);
    }
    Keyboard.Focus((IInputElement)(object)gridData);
  }

  private void gridData_PreviewMouseDown(object sender, MouseButtonEventArgs e)
  {
    if (e.LeftButton == MouseButtonState.Pressed)
    {
      DataGrid dataGrid = sender as DataGrid;
      if (dataGrid != null)
      {
        DataGridRow selectedRow = DataGridUtil.GetSelectedRow(dataGrid, (InputEventArgs)e);
        // A row toggles only when it is under the pointer, a Ctrl key is held, it holds a
        // catalogue node item and that item is not read-only.
        if (selectedRow != null && (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl)) && selectedRow.DataContext is clsVMCatalogueNodeItem nodeItem && !((clsVMGridRowItemBase)nodeItem).IsReadOnly)
        {
          nodeItem.IsChecked = !nodeItem.IsChecked;
          // Marking the event handled keeps the grid from also processing this mouse-down as a
          // normal click.
          e.Handled = true;
        }
      }
    }
  }

  private void gridData_PreviewKeyDown(object sender, KeyEventArgs e)
  {
    if (e.Key == Key.Space)
    {
      // Space toggles the selected item rather than the row under the pointer; the event is not
      // marked handled.
      clsVMCatalogueNodeItem selectedItem = m_ViewModel.SelectedItem;
      if (selectedItem != null && !((clsVMGridRowItemBase)selectedItem).IsReadOnly)
      {
        selectedItem.IsChecked = !selectedItem.IsChecked;
      }
    }
  }
}
