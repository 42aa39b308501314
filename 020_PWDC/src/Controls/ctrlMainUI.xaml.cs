/*
 * Main content of the addin: a collapsible left column listing the states, and a host area on the
 * right that shows one state screen at a time. InitializeDC must run first. It wires the state
 * machine and configuration events, creates the view model that serves as DataContext and backs
 * most public methods, restores the saved column width and shows the current state. ShowStateUI
 * swaps the hosted screen, asking non-cached screens to Terminate and reusing cached ones, and
 * each screen's StateDone event feeds back into SetNextState. Touch drags and the split button
 * resize the left column, and PrepareClose saves its width into the configuration.
 */
using PWDC.Classes;
using PWDC.Classes.Data;
using PWDC.Classes.General;
using PWDC.Classes.States;
using PWDC.Classes.ViewModel;
using PWDC.Controls.States;
using PWDC.Interfaces;
using JALREFEN.Enumerations;
using System;
using System.Collections.Generic;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows;
using System.Linq;

namespace PWDC.Controls
{
    /// <summary>
    /// Interaction logic for ctrlMainUI.xaml
    /// </summary>
    public partial class ctrlMainUI : ctrlBaseWpf
    {
        // List for cached wpf UI


        private List<ctrlStateWpf> m_StateCtrlCacheList = new List<ctrlStateWpf>();

        // Defines the default width of the left column
        private System.Windows.GridLength m_DefColWidth;

        // Defines, if the finger is touching
        private bool m_FingerTouch;

        // Contains the DC StateMachine
        private clsStateMachine m_StateMachine = null;

        // Defines variables for store prev touching point
        private double m_TouchX;
        /// <summary>
        /// Together with m_TouchX, this is the position from the previous qualifying touch frame;
        /// it only matters while m_FingerTouch is true and supplies the drag delta.
        /// </summary>
        private double m_TouchY;

        // Contains the data context for this user control
        private clsMainUiViewModel m_ViewModel;



        public ctrlMainUI()
            : base()
        {
            InitializeComponent();
            // This is the width from the XAML layout, captured before any saved width is applied;
            // ShowStateList and the split button restore this value when the column is collapsed.
            m_DefColWidth = this.gridcolLeft.Width;
            
            AddTranslateControl(this.lblDevice);
            AddTranslateControl(this.lblFavorites);
            AddTranslateControl(this.lblSettings);
            AddTranslateControl(this.lblDeviceExchangeActive);
            AddTranslateControl(this.btCancelDeviceExchange);

            // Touch.FrameReported is application-wide, so the handler itself filters touches by
            // their position relative to gridModalDialogParent.
            Touch.FrameReported += new TouchFrameEventHandler(Touch_FrameReported);
        }

        /// <summary>
        /// Resizes the left column through horizontal finger drags. Only the first touch point
        /// counts, and only while it is down and within the left column plus the splitter. The
        /// first qualifying frame just records the position. Later frames whose horizontal move
        /// exceeds the vertical move add the X delta to the width, clamped at zero. Example: width
        /// 200, previous X 150, current X 180 and Y moved by 5; 30 &gt; 5, so the width becomes
        /// 230.
        /// </summary>
        private void Touch_FrameReported(object sender, TouchFrameEventArgs e)
        {
            // Get all touch points on modal dialog parent grid
            TouchPointCollection pts = e.GetTouchPoints(gridModalDialogParent);
            // If 1 or more touch points on modal dialog parent grid
            if (pts.Count >= 1)
            {
                // Determine, if the Action is not up
                bool lastFingerTouch = (pts[0].Action != TouchAction.Up);
                // Determine if in device list
                if (lastFingerTouch)
                {
                    // Calculate current grid column width 
                    double currentColumnWidth = this.gridcolLeft.Width.Value + this.gridcolSplitter.Width.Value;

                    // If the current touch x position is greater than 
                    // the current grid column width, don't handle this touch
                    if (pts[0].Position.X > currentColumnWidth)
                    {
                        // A touch right of the splitter ends the drag, so a later touch in the
                        // column starts fresh instead of jumping by the distance in between.
                        lastFingerTouch = false;
                    }
                }

                // If we still consideer to touch
                if (lastFingerTouch)
                {
                    // If we've got no touch point in touching mode
                    if (!m_FingerTouch)
                    {
                        //  simple set the current touch coordinates to prev touch coords
                        m_TouchX = pts[0].Position.X;
                        // At the start of a drag, only the point is remembered so that the next
                        // frame has a reference.
                        m_TouchY = pts[0].Position.Y;
                    }
                    else
                    {
                        // else calculate the 'row/column' of the current and the last touch point
                        if (Math.Abs(m_TouchX - pts[0].Position.X) > Math.Abs(m_TouchY - pts[0].Position.Y))
                        {
                            // calc the new column width of the device list by tha delta from the last touching point
                            double newColumnWidth = this.gridcolLeft.Width.Value + pts[0].Position.X - m_TouchX;
                            // if column width is less than 0
                            if (newColumnWidth < 0)
                            {
                                // set column width to 0
                                newColumnWidth = 0;
                            }

                            // set the current grid column width to the calculated value
                            this.gridcolLeft.Width = new GridLength(newColumnWidth);
                        }


                        // simple set the current touch coordinates to prev touch coords
                        m_TouchX = pts[0].Position.X;
                        // The position is updated even for mostly vertical moves, so their
                        // horizontal part is never applied later.
                        m_TouchY = pts[0].Position.Y;
                    }
                }

                // Last touch point is the current touch point
                m_FingerTouch = lastFingerTouch;
            }
        }

        #region EventHandler

        public event EventHandler CloseUI;

        public event EventHandler IconizeUI;

        #endregion

        #region Properties

        public clsMainUiViewModel ViewModel
        {
            get
            {
                return this.m_ViewModel;
            }
        }

        #endregion


        /// <summary>
        /// Wraps a WinForms common dialog so that the view model's ModalActionActive flag is set
        /// while it is open. Any exception from the dialog is caught and the result stays Cancel,
        /// so the flag is reset in every case.
        /// </summary>
        public System.Windows.Forms.DialogResult ShowDialog(System.Windows.Forms.IWin32Window parent, System.Windows.Forms.CommonDialog dlg)
        {
            System.Windows.Forms.DialogResult result = System.Windows.Forms.DialogResult.Cancel;
            this.m_ViewModel.ModalActionActive = true;

            try
            {
                result = dlg.ShowDialog(parent);
            }
            catch
            {
            }

            this.m_ViewModel.ModalActionActive = false;

            return result;
        }

        /// <summary>
        /// Same as the overload above, but for a WinForms form and without returning the dialog
        /// result.
        /// </summary>
        public void ShowDialog(System.Windows.Forms.IWin32Window parent, System.Windows.Forms.Form frm)
        {
            this.m_ViewModel.ModalActionActive = true;

            try
            {
                frm.ShowDialog(parent);
            }
            catch
            {
            }

            this.m_ViewModel.ModalActionActive = false;
        }

        /// <summary>
        /// Reopens the left column at its XAML default width only when it is collapsed; any
        /// positive width, including a dragged one, is left unchanged.
        /// </summary>
        public void ShowStateList()
        {
            // If the left hand side column width is zero, saved width back
            if (this.gridcolLeft.Width.Value <= 0)
            {
                this.gridcolLeft.Width = m_DefColWidth;
            }
        }


        /// <summary>
        /// Replaces the hosted screen with a new ctrlWpfNoState. A hosted state screen whose state
        /// does not support caching must agree through Terminate; if it refuses, it is reactivated
        /// and nothing changes. Cached screens are only detached and stay in m_StateCtrlCacheList.
        /// </summary>
        private void ShowNoStateUI()
        {
            ctrlStateWpf ctrlState = null;
            bool isCancel = false;
            if (this.hostWpf.Child != null)
            {
                ctrlState = this.hostWpf.Child as ctrlStateWpf;
                if (ctrlState != null)
                {                    
                    if (!ctrlState.State.CachedUISupported)
                    {
                        if (!ctrlState.Terminate())
                        {
                            ctrlState.ReactivateUI();
                            isCancel = true;
                        }
                    }
                }

                if (!isCancel)
                {
                    this.hostWpf.Child = null;
                    this.hostWpf.Visibility = System.Windows.Visibility.Hidden;
                }
            }
                
            if (!isCancel)
            {
                ctrlWpfNoState noStatectrl = new ctrlWpfNoState();
                // The no-state control is created anew each time and has no Initialize, so it gets
                // the current language here.
                noStatectrl.SetLanguage(m_StateMachine.Addin.MainLanguage);
                this.hostWpf.Child = noStatectrl;
                this.hostWpf.Visibility = System.Windows.Visibility.Visible;
                ShowStateList();
            }
        }


        /// <summary>
        /// Shows the screen for the given state and selects that state in the view model. It
        /// returns true without changes if the state is already shown and force is false. It
        /// returns false if the current non-cached screen refuses Terminate. Otherwise it reuses a
        /// cached screen, or creates one from state.UIType, initializes it and caches it if the
        /// state allows.
        /// </summary>
        public bool ShowStateUI(clsState state, bool force = false)
        {
            bool success = false;
            bool isCancel = false;

            ctrlStateWpf ctrlState = this.hostWpf.Child as ctrlStateWpf;
            if (ctrlState != null && ctrlState.State == state && !force)
            {
                success = true;
                isCancel = true;
            }

            if (!isCancel)
            {
                if (ctrlState != null)
                {
                    if (!ctrlState.State.CachedUISupported)
                    {
                        success = ctrlState.Terminate();
                        if (!success)
                        {
                            ctrlState.ReactivateUI();
                            isCancel = true;
                        }
                    }
                }
            }

            // If we want to cancel, return 'success' as true
            // because the UI already is as requested
            
            if (!isCancel)
            {
                // Progress is reset and the host is hidden while the child is swapped, then made
                // visible again once the new screen is attached.
                SetProgress(0);
                this.hostWpf.Visibility = Visibility.Hidden;                
               
                ctrlStateWpf ctrlNewState = null;
                if (state.CachedUISupported)
                {
                    foreach (ctrlStateWpf item in m_StateCtrlCacheList)
                    {
                        if (item.State == state)
                        {
                            ctrlNewState = item;
                            break;
                        }
                    }
                }
                if (ctrlNewState == null)
                {
                    // UIType needs a public parameterless constructor; a new control is
                    // initialized with this window's state machine and takes over its font.
                    object ctrlObj = System.Activator.CreateInstance(state.UIType);
                    if (ctrlObj is ctrlStateWpf)
                    {
                        ctrlNewState = (ctrlStateWpf)ctrlObj;
                        ctrlNewState.Initialize(this.m_StateMachine, state);
                        // The subscription is made only when a control is created; cached controls
                        // keep it, so reusing them never subscribes twice.
                        ctrlNewState.StateDone += new EventHandler(BaseControl_StateDone);
                        if (state.CachedUISupported)
                        {
                            m_StateCtrlCacheList.Add(ctrlNewState);
                        }
                        ctrlNewState.FontFamily = this.FontFamily;
                        ctrlNewState.FontSize = this.FontSize;
                    }
                }
                else
                {
                    // Only reused controls get FullfillPreconditions, because newly created ones
                    // have just run Initialize.
                    ctrlNewState.FullfillPreconditions();
                }
                this.hostWpf.Child = ctrlNewState;
                ctrlNewState.Focus();
                success = true;
                hostWpf.Visibility = Visibility.Visible;
            }


            // If no error while showing the progess or GUI
            if (success && !isCancel)
            {
                // This is skipped when nothing was swapped, which is the early return for an
                // already shown state or a refused Terminate.
                this.m_ViewModel.SetSelectedState(state, true, true);
            }
            
            return success;
        }

        /// <summary>
        /// Passes the addin's main language to the hosted state screen, the view model and this
        /// control's own registered texts.
        /// </summary>
        public void SetLanguage()
        {
            ctrlStateWpf ctrlState = this.hostWpf.Child as ctrlStateWpf;
            if (ctrlState != null)
            {
                ctrlState.SetLanguage(m_StateMachine.Addin.MainLanguage);
            }
            this.m_ViewModel.SetLanguage();
            this.SetLanguage(m_StateMachine.Addin.MainLanguage);
        }

        public void PrepareClose()
        {
            // The width is truncated to int; for example, 212.7 is saved as 212. InitializeDC
            // restores it when it is not negative.
            m_StateMachine.Configuration.TreeWidth = (int)gridcolLeft.Width.Value;
        }

        public void SetProgress(float progress)
        {
            m_ViewModel.Progress = progress;
        }

        public void ShowMessage(string text, enumMsgBoxButtons buttons, params Action[] actionlist)
        {
            this.m_ViewModel.ShowMessage(text, buttons, actionlist);
        }

        /// <summary>
        /// Must be called before members that use the view model, such as SetProgress, ShowMessage
        /// or ShowStateUI, because m_ViewModel is created here.
        /// </summary>
        public void InitializeDC(clsStateMachine statemachine)
        {
            this.m_StateMachine = statemachine;
            
            m_StateMachine.StateRemoved += new EventHandler<clsEventArgs<clsState>>(StateMachine_StateRemoved);
            m_StateMachine.Configuration.RepresentationChanged += new EventHandler(Configuration_RepresentationChanged);
            // Applies the current representation's colours immediately, because the event only
            // reports later changes.
            Configuration_RepresentationChanged(m_StateMachine.Configuration, new EventArgs());

            this.m_ViewModel = new clsMainUiViewModel(statemachine);
            DataContext = this.m_ViewModel;
            // A negative saved width keeps the XAML default width.
            if (m_StateMachine.Configuration.TreeWidth >= 0)
            {
                gridcolLeft.Width = new System.Windows.GridLength(m_StateMachine.Configuration.TreeWidth);
            }

            // The view model and DataContext are already set at this point, as ShowStateUI resets
            // progress and selects the state through the view model.
            if (m_StateMachine.CurrentState != null)
            {
                ShowStateUI(m_StateMachine.CurrentState);
            }
            
            SetLanguage();
        }

        /// <summary>
        /// Forwards the call to the hosted child if it implements IDtmUI; it returns false when no
        /// such child is hosted.
        /// </summary>
        public bool ShowDefaultUi()
        {
            bool success = false;
            IDtmUI ictrlState = null;
            if (hostWpf.Child != null)
            {
                ictrlState = this.hostWpf.Child as IDtmUI;
            }
            if (ictrlState != null)
            {
                success = ictrlState.ShowDefaultUi();
            }

            return success;
        }

        /// <summary>
        /// Like ShowDefaultUi, but passes the requested user interface type and info to the hosted
        /// IDtmUI child.
        /// </summary>
        public bool ShowDeviceDtmUi(QuaneVelEnumUserinterfaceType uitype, string uiinfo)
        {
            bool success = false;
            IDtmUI ictrlState = null;
            if (hostWpf.Child != null)
            {
                ictrlState = this.hostWpf.Child as IDtmUI;
            }
            if (ictrlState != null)
            {
                success = ictrlState.ShowUi(uitype, uiinfo);
            }


            return success;
        }

        /// <summary>
        /// Asks the hosted UI to close. If a state screen for a different state than the given one
        /// is hosted, nothing is closed and true is returned. Otherwise an IDtmUI child decides
        /// through its own CloseControl, and any other child, or none, counts as closed.
        /// </summary>
        public bool CloseControl(clsState state)
        {
            bool success = false;

            if (state != null && this.hostWpf.Child != null)
            {
                ctrlStateWpf ctrlState = this.hostWpf.Child as ctrlStateWpf;
                if (ctrlState != null && ctrlState.State != state)
                {
                    success = true;
                }
            }
            if (!success)
            {

                IDtmUI ictrlState = null;
                if (hostWpf.Child != null)
                {
                    ictrlState = this.hostWpf.Child as IDtmUI;
                }
                if (ictrlState != null)
                {
                    success = ictrlState.CloseControl();
                }
                else
                {
                    success = true;
                }
            }

            return success;


        }

        public void ShowWaitWindow(string title)
        {
            this.m_ViewModel.ShowWaiting(title);
        }

        /// <summary>
        /// Does nothing if the view model holds no waiting box.
        /// </summary>
        public void HideWaitWindow()
        {
            if (this.m_ViewModel.WaitingBox != null)
            {
                m_ViewModel.WaitingBox.Hide();
                
            }
        }

        #region UI_EVENTHANDLERS

        private void btClose_Click(object sender, RoutedEventArgs e)
        {
            if (this.CloseUI != null)
            {
                CloseUI(this, e);
            }
        }

        private void btIconize_Click(object sender, RoutedEventArgs e)
        {
            if (IconizeUI != null)
            {
                IconizeUI(this, e);
            }
        }

        #endregion

        #region SPLITTER

        /// <summary>
        /// Toggles the left column between fully collapsed and the XAML default width; a dragged
        /// width is not restored after a collapse.
        /// </summary>
        private void btSplitHide_Click(object sender, MouseButtonEventArgs e)
        {
            if (gridcolLeft.Width.Value > 0)
            {
                gridcolLeft.Width = new System.Windows.GridLength(0);
            }
            else
            {
                gridcolLeft.Width = m_DefColWidth;
            }
        }

        #endregion



        private void gridState_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Marks every key as handled in the tunnelling preview, so the grid and its rows never
            // react to keyboard input.
            e.Handled = true;
        }

        /// <summary>
        /// Selects the clicked list row through the view model. A click on a cell only counts when
        /// its row's item is a clsMainUIListItem. A click that reaches a header, or neither a cell
        /// nor a header, keeps the sender row.
        /// </summary>
        private void gridState_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            DataGridRow dgr = sender as DataGridRow;
            DependencyObject hit = (DependencyObject)e.OriginalSource;
            // try to find DataGridCell or DataGridColumnHeader in hit hierarchy
            while (hit != null && !(hit is DataGridCell) && !(hit is DataGridColumnHeader))
                hit = VisualTreeHelper.GetParent(hit);

            if (hit is DataGridCell)
            {
                // go up in hierarchy until we find something that is no DataGridCell
                while (hit != null && !(hit is DataGridRow))
                    hit = VisualTreeHelper.GetParent(hit);

                if (hit != null)
                {
                    if (!(((DataGridRow)hit).Item is clsMainUIListItem))
                    {
                        dgr = null;
                    }
                }
                else
                    dgr = null;

            }

            if (dgr != null)
            {
                clsMainUIListItem listitem = dgr.Item as clsMainUIListItem;
                if (listitem != null)
                {
                    // The selection is queued with BeginInvoke on the GUI thread invoker, so it
                    // runs asynchronously and not inside the current mouse handler.
                    this.m_StateMachine.Addin.UIKernel.GUIThreadInvoker.BeginInvoke(
                        new Action<clsMainUIListItem>(this.m_ViewModel.SetSelectedListItem), new object[] { listitem });
                }
            }
        }

        /// <summary>
        /// Terminates and drops the cached screen of a removed state; states without a cached
        /// screen are ignored.
        /// </summary>
        private void StateMachine_StateRemoved(object sender, clsEventArgs<clsState> e)
        {
            foreach (ctrlStateWpf item in m_StateCtrlCacheList)
            {
                if (item.State == e.Parameter)
                {
                    item.Terminate();
                    m_StateCtrlCacheList.Remove(item);
                    // Leaving the loop right after Remove is required, because continuing to
                    // enumerate a List after it is modified throws.
                    break;
                }
            }
        }

        /// <summary>
        /// Advances the state machine from the state of the screen that raised StateDone; nothing
        /// happens if InitializeDC has not run or the sender is not a state screen.
        /// </summary>
        private void BaseControl_StateDone(object sender, EventArgs e)
        {
            if (this.m_StateMachine != null)
            {
                clsState state = null;
                if (sender is ctrlStateWpf)
                {
                    state = ((ctrlStateWpf)sender).State;
                }
                if (state != null)
                {
                    m_StateMachine.SetNextState(state);
                }
            }
        }

        /// <summary>
        /// Copies a representation-specific resource to its generic key; for example, with
        /// representation name R, the entry R_DCHighlightTextColor is stored under
        /// DCHighlightTextColor.
        /// </summary>
        private void SetResource(string representation, string name)
        {
            this.Resources[name] = this.Resources[representation + "_" + name];
        }

        /// <summary>
        /// Switches the six colour resources to the configuration's current representation; senders
        /// that are not a clsConfiguration are ignored.
        /// </summary>
        private void Configuration_RepresentationChanged(object sender, EventArgs e)
        {
            clsConfiguration config = sender as clsConfiguration;
            if (config != null)
            {
                String representation = config.Representation.ToString();
                SetResource(representation, "DCMainMenuBackgroundColor");
                SetResource(representation, "DCMainMenuTextColor");
                SetResource(representation, "DCMainMenuBorderColor");
                SetResource(representation, "DCHighlightTextColor");
                SetResource(representation, "DCStateListBorderColor");
                SetResource(representation, "DCQuaneVelLogoTextColor");
                
            }
        }
    }
}
