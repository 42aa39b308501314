/*
 * Shows a startup wizard with a grid of recently used entries and a grid of templates. Releasing
 * the left mouse button on a row, or pressing Enter on the selected row, runs that item's command.
 * When the scroll area is resized, its usable width is divided by a column width taken from
 * application resources, and the resulting count of item columns is stored in the control's Tag.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using QuaneVel.Classes.Data;
using QuaneVel.Classes.ViewModel;
using PWUtil.WPF.Classes.GridControl;

namespace QuaneVel.Controls;

public partial class ctrlUIStartupWizard : ctrlBaseUIChildContentWpf
{
  /// <summary>
  /// Width of one item column in pixels: the list item width resource plus the list item offset
  /// resource.
  /// </summary>
  private int m_ColumnWith;

  public static ctrlUIStartupWizard FactoryCreateControl(string projectname)
  {
    return new ctrlUIStartupWizard(new clsVMUIStartupWizard(projectname, null));
  }

  private ctrlUIStartupWizard(clsVMUIStartupWizard viewmodel) : base((clsVMUIChildContentBase)viewmodel)
  {
    InitializeComponent();
    AddTranslateControl(lblRecentlyUsed);
    AddTranslateControl(lblTemplates);
    AddTranslateControl((DataGrid)gridDataRecentlyUsed);
    AddTranslateControl((DataGrid)gridDataTemplate);
    SetLanguage(((TorneRo.App)Application.Current).MainLanguage);
    m_ColumnWith = Convert.ToInt32(Application.Current.TryFindResource((object)"PWWindowListItemWidth")) + Convert.ToInt32(Application.Current.TryFindResource((object)"PWWindowListItemOffset"));
  }

  private void scrollItems_SizeChanged(object sender, SizeChangedEventArgs e)
  {
    // The actual width is truncated to a whole number of pixels before the vertical scroll bar
    // width is subtracted.
    double num = (int)((FrameworkElement)scrollItems).ActualWidth;
    if (((ScrollViewer)scrollItems).ComputedVerticalScrollBarVisibility == Visibility.Visible)
    {
      num -= SystemParameters.VerticalScrollBarWidth;
    }

    // Integer division gives the count of whole columns that fit. For example, 1000 minus a
    // 17-pixel scroll bar leaves 983, and 983 divided by a 320-pixel column gives 3.
    int num2 = (int)num / m_ColumnWith;
    // A scroll area narrower than one column still reports one column.
    if (num2 == 0)
    {
      num2 = 1;
    }

    ((FrameworkElement)this).Tag = num2;
  }

  private void gridData_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
  {
    DataGrid dataGrid = sender as DataGrid;
    if (dataGrid != null)
    {
      DataGridRow selectedRow = DataGridUtil.GetSelectedRow(dataGrid, (InputEventArgs)e);
      // Only rows whose item has a command react; clicks on other rows fall through to normal grid
      // handling.
      if (selectedRow != null && selectedRow.DataContext is clsVMStartupUiItem item && item.Command != null)
      {
        item.Command.Execute((object)null);
        e.Handled = true;
      }
    }
  }

  private void gridData_KeyDown(object sender, KeyEventArgs e)
  {
    if (e.Key == Key.Return && sender is DataGrid { SelectedItem: clsVMStartupUiItem selectedItem } && selectedItem.Command != null)
    {
      selectedItem.Command.Execute((object)null);
      e.Handled = true;
    }
  }

  /// <summary>
  /// Gives focus to cntMain and then moves it to the next element, so keyboard input starts on the
  /// first focusable item inside it.
  /// </summary>
  protected override void OnLoaded()
  {
    base.OnLoaded();
    ((UIElement)cntMain).Focus();
    ((UIElement)cntMain).MoveFocus(new TraversalRequest(FocusNavigationDirection.Next));
  }
}
