/*
 * Hosts the main window content: a project node grid on the left and a WPF host on the right that
 * shows one UI view model at a time. The constructor reads three left-column widths from the
 * registry settings key, one per view mode, and applies the one for the active mode.
 * splitTree_LayoutUpdated keeps the matching field current, and PrepareClose writes all three
 * back. The grid's keyboard and mouse handlers build a multi-selection by setting IsChecked on
 * NodeList items, and they share the fields m_IsShiftActionStart and m_ShiftMouseSelectedIndex. A
 * second class runs an update-list item's command on a left click or on Return.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using QuaneVel.Classes.Base;
using QuaneVel.Classes.Data;
using QuaneVel.Classes.Helper;
using QuaneVel.Classes.UiComboData;
using QuaneVel.Classes.ViewModel;
using QuaneVelNetHelper.Classes;
using TorneRo;
using JALREFEN;
using JALREFEN.Interfaces;
using JALREFEN.Utils;
using JALREFEN.Version;
using PWUtil.Language.Base;
using PWUtil.Language.Classes;
using PWUtil.WPF.Classes.GridControl;
using PWUtil.WPF.Controls;
using PWUtil5;

namespace QuaneVel.Controls
{
    /// <summary>
    /// Interaction logic for ctrlMainCntQuaneVel.xaml
    /// </summary>
    public partial class ctrlMainCntQuaneVel : ctrlMainCnt
    {
        #region Member
        /// <summary>
        /// View model whose UI currently sits in hostWpf, or null while the host is hidden.
        /// </summary>
        private clsVMBaseUI m_UIViewmodel;
        /// <summary>
        /// Lazily created view model of the window dock manager. ShowUi never closes it when
        /// another UI replaces it; only CloseWindowManager does.
        /// </summary>
        private clsVMBaseUI m_WindowManagerViewModel;
        /// <summary>
        /// Left-column widths for the standard, reduced and advanced project views. These defaults
        /// stay in place when the registry holds no usable positive value.
        /// </summary>
        private int m_StandardSplitterWidth = 175;
        private int m_ReducedSplitterWidth = 350;
        private int m_AdvancedSplitterWidth = 600;
        /// <summary>
        /// When true, the next Shift+arrow step unchecks every node and starts a new range at the
        /// current item instead of extending the existing one. Ctrl key-up and a left mouse-down in
        /// select mode set it, and every keyboard selection step clears it.
        /// </summary>
        private bool m_IsShiftActionStart;
        /// <summary>
        /// Anchor row index for Shift+click ranges. A value of -1 means the index of the selected
        /// item is used, and Shift key-up resets it to -1.
        /// </summary>
        private int m_ShiftMouseSelectedIndex = -1;
        #endregion

        #region Construction/Destruction
        /// <summary>
        /// public constructor
        /// </summary>
        public ctrlMainCntQuaneVel()
            : base(new clsVMMainCntQuaneVel())
        {
            // Keeps a typed reference so later code needs no cast. It must be set before
            // GetSplitterWidth and UpdateProjectView, which read it.
            this.ViewModel = (clsVMMainCntQuaneVel)base.ViewModel;
            this.InitializeComponent();

            this.AddTranslateControl(this.gridData);
            this.AddTranslateControl(this.btWindowList);
            this.AddTranslateControl(this.btHelp);
            this.AddTranslateControl(this.btMessages);

            this.SetLanguage(((App)Application.Current).MainLanguage);

            // The widths must be loaded before UpdateProjectView applies one of them to the
            // column.
            this.GetSplitterWidth("StandardSplitterPosition", ref this.m_StandardSplitterWidth);
            this.GetSplitterWidth("ReducedSplitterPosition", ref this.m_ReducedSplitterWidth);
            this.GetSplitterWidth("AdvancedSplitterPosition", ref this.m_AdvancedSplitterWidth);

            this.UpdateProjectView();
        }
        #endregion

        #region Properties
        /// <summary>
        /// public readonly property ViewModel
        /// </summary>
        public clsVMMainCntQuaneVel ViewModel { get; private set; }

        /// <summary>
        /// public readonly property WindowManagerViewModel
        /// </summary>
        public clsVMBaseUI WindowManagerViewModel
        {
            get { return this.m_WindowManagerViewModel; }
        }

        #endregion

        #region Methods
        /// <summary>
        /// Moves the selected node by increment rows and updates the IsChecked marks. Up and Down
        /// pass ±1, and PageUp and PageDown pass ±5. Without modifiers, only the final row is
        /// checked. With Ctrl, checks are kept and only the selection moves. With Shift, a checked
        /// range grows or shrinks.
        /// </summary>
        private void SetKeyboardSelection(int increment)
        {
            // A zero step moves nothing but still ends any pending shift action.
            if (increment == 0)
            {
                this.m_IsShiftActionStart = false;
                return;
            }

            clsVMNodeItem item = this.ViewModel.ProjectView.SelectedItem;

            // Finds the position of the selected item. If it is not in NodeList, idx stays -1 and
            // the method returns.
            int idx = -1;
            for (int i = 0; i < this.ViewModel.ProjectView.NodeList.Count; i++)
            {
                if (this.ViewModel.ProjectView.NodeList[i].Equals(item))
                {
                    idx = i;
                    break;
                }
            }
            if (idx < 0 || idx >= this.ViewModel.ProjectView.NodeList.Count)
            {
                this.m_IsShiftActionStart = false;
                return;
            }

            // Stops at the list edges: Down on the last row or Up on the first row changes
            // nothing.
            bool isMoveOk = false;
            if (increment > 0)
                isMoveOk = (idx < this.ViewModel.ProjectView.NodeList.Count - 1);
            else
                isMoveOk = (idx > 0);
            if (!isMoveOk)
            {
                this.m_IsShiftActionStart = false;
                return;
            }

            bool isShiftPressed = Keyboard.IsKeyDown(Key.LeftShift) || Keyboard.IsKeyDown(Key.RightShift);
            bool isCtrlPressed = Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl);
            int olderesSelectedIndex = -1;
            int latestSelectedIndex = -1;

            // Without Ctrl, existing checks are scanned for the first and last checked index,
            // which give the extent of the current range. They are cleared unless Shift extends
            // that range. After a Ctrl release or a click, the pending flag forces a fresh start,
            // and the indexes stay -1.
            if (!isCtrlPressed)
            {
                for (int i = 0; i < this.ViewModel.ProjectView.NodeList.Count; i++)
                {
                    clsVMNodeItem ni = this.ViewModel.ProjectView.NodeList[i];
                    if (ni.IsChecked)
                    {
                        if (!this.m_IsShiftActionStart)
                        {
                            if (olderesSelectedIndex < 0)
                                olderesSelectedIndex = i;
                            latestSelectedIndex = i;
                        }
                        if (!isShiftPressed || this.m_IsShiftActionStart)
                            ni.IsChecked = false;
                    }
                }
            }

            if (isShiftPressed)
                item.IsChecked = true;

            if (increment > 0)
            {
                if (isShiftPressed)
                {
                    // Shift+Down from the top of a range that reaches further down shrinks it. For
                    // example, with rows 2..4 checked, the selection on row 2 and
                    // latestSelectedIndex 4, row 2 is unchecked and row 3 becomes the selection,
                    // leaving 3..4.
                    if (latestSelectedIndex >= 0 && latestSelectedIndex > idx)
                        item.IsChecked = false;
                }
                // Walks at most increment rows past idx, stopping at the last row. The item left
                // in item is the row that gets selected. For PageDown from row 7 of 10, the loop
                // visits rows 8 and 9 and ends on row 9.
                for (idx++; increment > 0 && idx < this.ViewModel.ProjectView.NodeList.Count; increment--, idx++)
                {
                    item = this.ViewModel.ProjectView.NodeList[idx];

                    if (isShiftPressed)
                    {
                        if (item.IsChecked)
                        {
                            // Inside a shrinking range, rows before the last step are unchecked.
                            // For PageDown from row 2 with latest 4, row 3 is unchecked at
                            // increment 5, row 4 stays checked, and rows 5..7 are checked, giving
                            // 4..7.
                            if (latestSelectedIndex >= 0 && latestSelectedIndex > idx && increment > 1)
                                item.IsChecked = false;
                        }
                        else
                            item.IsChecked = true;
                    }
                    else if (!isCtrlPressed)
                    {
                        // Without modifiers, only the landing row is checked: the row reached with
                        // one step left, or the last row when the list ends earlier.
                        if (increment == 1 || idx == this.ViewModel.ProjectView.NodeList.Count - 1)
                            item.IsChecked = true;
                    }
                }
            }
            else
            {
                if (isShiftPressed)
                {
                    // Mirror of the Down case: Shift+Up from the bottom of a range that reaches
                    // further up unchecks the current row.
                    if (olderesSelectedIndex >= 0 && olderesSelectedIndex < idx)
                        item.IsChecked = false;
                }
                // Walks upward at most -increment rows, stopping at row 0.
                for (idx--; increment < 0 && idx >= 0; increment++, idx--)
                {
                    item = this.ViewModel.ProjectView.NodeList[idx];
                    if (isShiftPressed)
                    {
                        if (item.IsChecked)
                        {
                            if (olderesSelectedIndex >= 0 && olderesSelectedIndex < idx && increment < -1)
                                item.IsChecked = false;
                        }
                        else
                            item.IsChecked = true;
                    }
                    else if (!isCtrlPressed)
                    {
                        if (increment == -1 || idx == 0)
                            item.IsChecked = true;
                    }
                }
            }

            // Selects the last row visited, then clears the pending flag so the next Shift step
            // extends the range instead of restarting it.
            this.ViewModel.SetSelectedProjectNodeItem(item, true, false, true, false);
            this.m_IsShiftActionStart = false;
        }
        /// <summary>
        /// Lets the base decide whether closing may go ahead, then stores the three column widths
        /// under the settings key in a section named after the view model type. The base result is
        /// returned whatever the registry writes do.
        /// </summary>
        internal override bool PrepareClose()
        {
            bool closeValue = base.PrepareClose();

            clsRegistry.SetRegValue(this.ViewModel.PWApp.PWPO.SystemInformation.KeySettings,
                typeof(clsVMMainCntQuaneVel).Name,
                "",
                "StandardSplitterPosition",
                this.m_StandardSplitterWidth.ToString());
            clsRegistry.SetRegValue(this.ViewModel.PWApp.PWPO.SystemInformation.KeySettings,
                typeof(clsVMMainCntQuaneVel).Name,
                "",
                "ReducedSplitterPosition",
                this.m_ReducedSplitterWidth.ToString());
            clsRegistry.SetRegValue(this.ViewModel.PWApp.PWPO.SystemInformation.KeySettings,
                typeof(clsVMMainCntQuaneVel).Name,
                "",
                "AdvancedSplitterPosition",
                this.m_AdvancedSplitterWidth.ToString());

            return closeValue;
        }
        /// <summary>
        /// public method SetLanguage
        /// </summary>
        /// <param name="language">Language language</param>
        public override void SetLanguage(Language language)
        {
            // Translates this control, then the UI currently hosted on the right (if it is a
            // ctrlBaseWpf) and the window header.
            base.SetLanguage(language);

            if (this.hostWpf.Child is ctrlBaseWpf child)
                child.SetLanguage(language);

            this.ctrlWindowHeader.SetLanguage(language);
        }
        /// <summary>
        /// Get size of splitter between project and device view
        /// </summary>
        private void GetSplitterWidth(string name, ref int value)
        {
            // The incoming value serves both as the registry default and as the fallback when
            // conversion fails.
            int dv = value;
            Exception exc = null;
            value = ToolFunctions.ToInt(clsRegistry.GetRegValueString(
                this.ViewModel.PWApp.PWPO.SystemInformation.KeySettings,
                typeof(clsVMMainCntQuaneVel).Name,
                "", name, dv.ToString()), dv, ref exc);

            // Zero or negative stored widths are rejected. A stored "0" for
            // StandardSplitterPosition leaves the width at 175.
            if (value <= 0)
                value = dv;
        }

        /// <summary>
        /// Close window manager view
        /// </summary>
        public void CloseWindowManager()
        {
            // Does nothing when no window manager was opened.
            if (this.m_WindowManagerViewModel == null)
                return;

            App app = (App)Application.Current;
            app.CloseUI("ADDDEVICE");

            // If the window manager is on display, the host is emptied first. ShowUi skips
            // PrepareCloseUI for the window manager, so it is called once, explicitly, below.
            if (this.m_UIViewmodel == this.m_WindowManagerViewModel)
                this.ShowUi(null);

            this.m_WindowManagerViewModel.PrepareCloseUI();
            this.m_WindowManagerViewModel = null;
        }
        /// <summary>
        /// Open window manager view
        /// </summary>
        public clsVMBaseUI OpenWindowManager(ObservableCollection<clsVMBaseUI> windowlist)
        {
            // Creates the dock manager only on the first call. Later calls return the cached view
            // model, and their windowlist argument is not used.
            if (this.m_WindowManagerViewModel == null)
            {
                ctrlWindowDockManager view = new ctrlWindowDockManager();
                ((clsViewModelWindowDockManager)view.ViewModel).WindowList = windowlist;
                this.m_WindowManagerViewModel = view.ViewModel;
            }
            return this.m_WindowManagerViewModel;
        }
        /// <summary>
        /// Show Ui
        /// </summary>
        /// <param name="uiviewmodel">clsBaseUI</param>
        public void ShowUi(clsVMBaseUI uiviewmodel)
        {
            App app = (App)Application.Current;
            // Calls from other threads are queued onto the GUI thread with BeginInvoke. They
            // return before the UI is actually shown.
            if (app.PWApp.PWPO.GUIThreadInvoker.InvokeRequired)
            {
                app.PWApp.PWPO.GUIThreadInvoker.BeginInvoke((Action<clsVMBaseUI>)ShowUi, new object[] { uiviewmodel });
                return;
            }

            // Showing the same view model again is a no-op.
            if (this.m_UIViewmodel != uiviewmodel)
            {
                ctrlBaseUIWpf uiview = null;
                // The previous UI is told to close unless it is the window manager, which stays
                // alive for reuse until CloseWindowManager.
                if ((this.m_UIViewmodel != null) && (this.m_UIViewmodel != this.m_WindowManagerViewModel))
                    this.m_UIViewmodel.PrepareCloseUI();
                this.m_UIViewmodel = uiviewmodel;
                if (this.m_UIViewmodel != null)
                    uiview = this.m_UIViewmodel.UI;
                this.hostWpf.Child = uiview;
                // The host is hidden when no view model is shown, for example after ShowUi(null).
                this.hostWpf.Visibility = uiview == null ? Visibility.Hidden : Visibility.Visible;
            }
        }
        /// <summary>
        /// Update project view
        /// </summary>
        public void UpdateProjectView()
        {
            // Advanced view takes precedence over reduced; when neither flag is set, the standard
            // width applies.
            int width = this.m_StandardSplitterWidth;

            if (this.ViewModel.ProjectView.AdvancedView)
                width = this.m_AdvancedSplitterWidth;
            else if (this.ViewModel.ProjectView.ReducedView)
                width = this.m_ReducedSplitterWidth;

            this.gridcolLeft.Width = new GridLength(width);
        }
        #endregion

        #region Eventhandler
        /// <summary>
        /// Handles the override Loaded event of the ctrlMainCntQuaneVel object
        /// </summary>
        protected override void OnLoaded()
        {
            base.OnLoaded();

            // Puts initial keyboard focus on the project button once the control is loaded.
            Keyboard.Focus(this.btProject);
        }
        private void ProjectView_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            clsVMNodeItem nodeItem = this.gridData.SelectedItem as clsVMNodeItem;

            // Looks up the device shortcuts for the grid's current row, keyed by a hash of the key
            // and the modifiers. A matching command runs and the key is consumed.
            var dict = clsDeviceMenuHelper.GetDeviceShortCuts(this.ViewModel.ProjectView, nodeItem);
            string hash = clsDeviceMenuHelper.GetKeyboardHash(e.Key, Keyboard.Modifiers);
            if (dict.ContainsKey(hash))
            {
                dict[hash].Command.Execute(null);
                e.Handled = true;
            }
        }
        private void gridData_PreviewKeyUp(object sender, KeyEventArgs e)
        {
            switch (e.Key)
            {
                case Key.LeftShift:
                case Key.RightShift:
                    // Releasing Shift ends the Shift+click range, so the next Shift+click anchors
                    // at the selected item again.
                    this.m_ShiftMouseSelectedIndex = -1;
                    break;
                case Key.LeftCtrl:
                case Key.RightCtrl:
                    // Releasing Ctrl makes the next Shift+arrow start a new range.
                    this.m_IsShiftActionStart = true;
                    break;
            }
        }
        private void gridData_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Device shortcuts win over navigation: a key they consume is not treated as
            // navigation below.
            this.ProjectView_PreviewKeyDown(sender, e);

            if (!e.Handled)
            {
                switch (e.Key)
                {
                    case Key.Up:
                    case Key.Down:
                    case Key.PageDown:
                    case Key.PageUp:
                        // In select mode, navigation keys are consumed so that
                        // SetKeyboardSelection alone moves the selection. Outside select mode,
                        // they are left to the grid.
                        if (this.ViewModel.ProjectView.IsSelectModeActive)
                        {
                            switch (e.Key)
                            {
                                case Key.Up:
                                    this.SetKeyboardSelection(-1);
                                    break;
                                case Key.Down:
                                    this.SetKeyboardSelection(1);
                                    break;
                                case Key.PageUp:
                                    this.SetKeyboardSelection(-5);
                                    break;
                                case Key.PageDown:
                                    this.SetKeyboardSelection(5);
                                    break;
                            }
                            e.Handled = true;
                        }
                        break;
                    case Key.Space:
                        if (this.ViewModel.ProjectView.IsSelectModeActive)
                        {
                            // Ctrl+Space toggles the check mark of the selected node. The event is
                            // not marked handled.
                            if (Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl))
                            {
                                clsVMNodeItem item = this.ViewModel.ProjectView.SelectedItem;
                                if (item != null)
                                    item.IsChecked = !item.IsChecked;
                            }
                        }
                        break;
                    case Key.Return:
                        // Return opens the device popup for the selected node in every mode, and
                        // the key is always consumed.
                        this.ViewModel.ProjectView.CommandShowDevicePopup.Execute(this.ViewModel.ProjectView.SelectedItem);
                        e.Handled = true;
                        break;
                }
            }
        }
        /// <summary>
        /// Behandelt das PreviewMouseDown-Ereignis des gridData-Steuerelements.
        /// </summary>
        private void gridData_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            // Mouse selection logic applies only to the left button and only in select mode. Any
            // such click marks the next Shift+arrow step as a fresh start.
            if (e.LeftButton == MouseButtonState.Pressed)
            {
                if (this.ViewModel.ProjectView.IsSelectModeActive)
                {
                    DataGrid grid = sender as DataGrid;
                    if (grid != null)
                    {
                        this.m_IsShiftActionStart = true;
                        DataGridRow row = grid.GetSelectedRow(e);
                        if (row != null)
                        {
                            DataGridCell cell = grid.GetSelectedCell(e);
                            if (cell != null)
                            {
                                string id = cell.Column.GetValue(DataGridUtil.NameProperty).ToString();
                                clsVMNodeItem item = row.DataContext as clsVMNodeItem;
                                if (item != null)
                                {
                                    // Clicks in the check-box column only make the row the
                                    // selection; every other column applies the selection rules
                                    // below.
                                    if (id != "colChecked")
                                    {
                                        bool isShiftPressed = Keyboard.IsKeyDown(Key.LeftShift) || Keyboard.IsKeyDown(Key.RightShift);
                                        bool isCtrlPressed = Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl);

                                        if (isShiftPressed)
                                        {
                                            // The anchor for Shift+click is the saved anchor or,
                                            // on the first Shift+click, the index of the selected
                                            // item. For example, with the selection on row 3, a
                                            // Shift+click on row 6 checks rows 3..6 and keeps 3 as
                                            // the anchor for further Shift+clicks.
                                            int currentSelectedItem = this.m_ShiftMouseSelectedIndex;
                                            int currentClickItem = -1;

                                            clsVMNodeItem selectedItem = this.ViewModel.ProjectView.SelectedItem;
                                            for (int i = 0; i < this.ViewModel.ProjectView.NodeList.Count; i++)
                                            {
                                                clsVMNodeItem ni = this.ViewModel.ProjectView.NodeList[i];
                                                if (ni.Equals(item))
                                                    currentClickItem = i;
                                                if (currentSelectedItem < 0 && ni.Equals(selectedItem))
                                                    currentSelectedItem = i;
                                            }
                                            if (currentClickItem >= 0 && currentSelectedItem >= 0)
                                            {
                                                // Shift+Ctrl+click adds the range to the existing
                                                // checks, while plain Shift+click replaces them.
                                                if (!isCtrlPressed)
                                                {
                                                    foreach (clsVMNodeItem ni in this.ViewModel.ProjectView.NodeList)
                                                        ni.IsChecked = false;
                                                }
                                                if (currentClickItem < currentSelectedItem)
                                                {
                                                    for (int i = currentClickItem; i <= currentSelectedItem; i++)
                                                        this.ViewModel.ProjectView.NodeList[i].IsChecked = true;
                                                }
                                                else
                                                {
                                                    for (int i = currentSelectedItem; i <= currentClickItem; i++)
                                                        this.ViewModel.ProjectView.NodeList[i].IsChecked = true;
                                                }
                                                this.m_ShiftMouseSelectedIndex = currentSelectedItem;
                                            }
                                            // The clicked row ends up checked even when its index
                                            // or the anchor was not found.
                                            item.IsChecked = true;
                                        }
                                        else if (!isCtrlPressed)
                                        {
                                            // A plain click leaves only the clicked row checked.
                                            foreach (clsVMNodeItem ni in this.ViewModel.ProjectView.NodeList)
                                                ni.IsChecked = false;
                                            item.IsChecked = true;
                                        }
                                        else
                                        {
                                            // Ctrl+click toggles the row. On the row that is
                                            // already selected, the event is consumed so the grid
                                            // does not process this click further.
                                            item.IsChecked = !item.IsChecked;
                                            if (item.Equals(this.ViewModel.ProjectView.SelectedItem))
                                                e.Handled = true;
                                        }
                                    }
                                    else
                                    {
                                        this.ViewModel.SetSelectedProjectNodeItem(item, true, false, true, false);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Behandlung vom Verlust des Keyboard-Focus von gridData
        /// </summary>
        private void gridData_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
        }
        private void gridData_PreviewMouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            DataGrid grid = sender as DataGrid;
            if (grid != null)
            {
                DataGridRow row = grid.GetSelectedRow(e);
                if (row != null)
                {
                    clsVMNodeItem item = row.DataContext as clsVMNodeItem;
                    if (item != null)
                    {
                        // A double click on a row opens the default UI for its node and consumes
                        // the event.
                        this.ViewModel.ProjectView.CommandShowDefaultUI.Execute(item);
                        e.Handled = true;
                    }
                }
            }
        }
        private void gridData_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Space left for the logo is the grid width minus the logo panel's margins. The text
            // is hidden first, then the image. For example, with 150 available, a 64 wide image
            // and a 120 wide text, the text is collapsed and the image stays visible.
            double width = this.gridData.ActualWidth
                - this.panelLogo.Margin.Left
                - this.panelLogo.Margin.Right;
            if (width < this.picLogoImage.Width + this.picLogoText.Width)
            {
                this.picLogoText.Visibility = Visibility.Collapsed;
                if (width < this.picLogoImage.Width)
                    this.picLogoImage.Visibility = Visibility.Collapsed;
                else
                    this.picLogoImage.Visibility = Visibility.Visible;
            }
            else
            {
                this.picLogoText.Visibility = Visibility.Visible;
                this.picLogoImage.Visibility = Visibility.Visible;
            }
        }
        private void splitTree_LayoutUpdated(object sender, EventArgs e)
        {
            // Records the current column width in the field of the active view mode, so that
            // PrepareClose saves the width the user dragged to. The fractional part of the width
            // is dropped.
            if (this.ViewModel.ProjectView.AdvancedView)
                this.m_AdvancedSplitterWidth = (int)this.gridcolLeft.Width.Value;
            else if (this.ViewModel.ProjectView.ReducedView)
                this.m_ReducedSplitterWidth = (int)this.gridcolLeft.Width.Value;
            else
                this.m_StandardSplitterWidth = (int)this.gridcolLeft.Width.Value;
        }
        #endregion

    }
    /// <summary>
    /// Interaktionslogik für ctrlUIUpdateList.xaml
    /// </summary>
    public partial class ctrlUIUpdateList : ctrlBaseUIChildContentWpf
    {
        /// <summary>
        /// public constructor
        /// </summary>
        public ctrlUIUpdateList()
            : base(new clsVMUIUpdateList())
        {
            // Registers the update grid for translation and applies the application's current
            // language.
            this.InitializeComponent();

            this.AddTranslateControl(this.gridDataUpdate);

            this.SetLanguage(((App)Application.Current).MainLanguage);
        }

        /// <summary>
        /// A left-button release on a row runs that row's command, if it has one, and consumes the
        /// event.
        /// </summary>
        private void gridData_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            DataGrid grid = sender as DataGrid;
            if (grid != null)
            {
                DataGridRow row = grid.GetSelectedRow(e);
                if (row != null)
                {
                    clsVMStartupUiItem updateitem = row.DataContext as clsVMStartupUiItem;
                    if (updateitem != null && updateitem.Command != null)
                    {
                        updateitem.Command.Execute(null);
                        e.Handled = true;
                    }
                }
            }
        }
        private void gridData_KeyDown(object sender, KeyEventArgs e)
        {
            // Return runs the command of the grid's selected item, if it has one, and consumes the
            // key.
            if (e.Key == Key.Return)
            {
                DataGrid grid = sender as DataGrid;
                if (grid != null)
                {
                    clsVMStartupUiItem updateitem = grid.SelectedItem as clsVMStartupUiItem;
                    if (updateitem != null && updateitem.Command != null)
                    {
                        updateitem.Command.Execute(null);
                        e.Handled = true;
                    }
                }
            }
        }
    }
}
