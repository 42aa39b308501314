/*
 * Keeps the main window's list of states and their function rows in step with a state machine, and
 * turns selections in that list into state changes and shown UIs. The constructor fills GridList
 * from the state stack and subscribes to the state machine's add, remove and change events, which
 * then insert, drop or reselect rows. SetSelectedState and SetSelectedListItem call into each
 * other: the first updates the selected state, button states and action list, the second expands a
 * node's functions into the list and picks the matching row. Message and waiting boxes are created
 * on demand and exposed for binding.
 */
#region

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using PWDC.Classes.Actions;
using PWDC.Classes.Data;
using PWDC.Classes.General;
using PWDC.Classes.States;
using PWDC.Interfaces;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using PWUtil5;
using PWDC.Classes.Functions;

#endregion

namespace PWDC.Classes.ViewModel
{
  /// <summary>
  /// Represents the main UI of the Device Commissioning addin.
  /// </summary>
  public class clsMainUiViewModel : clsViewModelBase
  {
    #region Private readonly fields

    /// <summary>
    /// Rows for the list view: one node row per shown state, each optionally followed by rows for
    /// that state's functions. Every scan or change of it in this class locks on the collection
    /// object itself.
    /// </summary>
    private readonly ObservableCollection<clsMainUIListItem> m_GridList = new ObservableCollection<clsMainUIListItem>();

    #endregion

    #region Private fields

    private List<clsAction> m_ActionList;
    private readonly ICommand m_CommandCancelDeviceExchange;
    private readonly ICommand m_CommandDevice;
    private readonly ICommand m_CommandFavorites;
    private readonly ICommand m_CommandHelp;
    private readonly ICommand m_CommandSettings;
    private bool m_ControlInitializationActive;
    private enumButtonState m_DeviceButtonState = enumButtonState.Enabled;
    /// <summary>
    /// True while the model holds a clipboard node; set only by Model_ClipboardNodeChanged and read
    /// by DeviceExchangeVisible.
    /// </summary>
    private bool m_DeviceExchangeActive;
    private enumButtonState m_FavoritesButtonState = enumButtonState.Enabled;
    private clsMessageBoxViewModel m_MessageBox;
    private bool m_ModalActionActive;
    private float m_Progress;
    /// <summary>
    /// Often reassigned through the field without a change notification; the code that does so
    /// raises SelectedListItem itself once a match is found.
    /// </summary>
    private clsMainUIListItem m_SelectedListItem;
    private clsState m_SelectedState;
    private enumButtonState m_SettingButtonState = enumButtonState.Enabled;
    private Visibility m_ShortInfoVisible;
    private clsStateMachine m_StateMachine;
    private clsWaitingBoxViewModel m_WaitingBox;
    /// <summary>
    /// Guard against re-entering SetSelectedListItem; calls that arrive while it is set return at
    /// once.
    /// </summary>
    private bool m_SetSelectedListItemLocked;
    #endregion


    /// <summary>
    /// Initializes a new instance of the <see cref="clsMainUiViewModel" /> class.
    /// </summary>
    /// <param name="statemachine">The statemachine.</param>
    public clsMainUiViewModel(clsStateMachine statemachine)
    {
      m_StateMachine = statemachine;

      // Intermediate states are left out when the configuration hides them, and each position is
      // the running row count, so shown rows get 0, 1, 2, ... with no gaps.
      foreach (clsState state in statemachine.StateStack)
      {
        if (!statemachine.Configuration.ShowIntermediateState && state.IntermediateState)
        {
          continue;
        }

        clsMainUIListItem item = new clsMainUIListItem(m_GridList.Count, state);

        lock (m_GridList)
        {
          m_GridList.Add(item);
        }

        // The current state is preselected through the fields, so no change notification is raised
        // during construction.
        if (state == statemachine.CurrentState)
        {
          m_SelectedListItem = item;
          m_SelectedState = state;
        }
      }

      //State changed events
      m_StateMachine.StateAdded += StateMachine_StateAdded;
      m_StateMachine.StateRemoved += StateMachine_StateRemoved;
      m_StateMachine.StateChanged += StateMachine_StateChanged;
      // Clipboard changes drive DeviceExchangeVisible.
      m_StateMachine.Model.ClipboardNodeChanged += Model_ClipboardNodeChanged;

      //Configuration Events
      m_StateMachine.Configuration.PropertyChanged += Configuration_PropertyChanged;

      //Set UI commands
      m_CommandDevice = new clsCommand(Device_Click);
      m_CommandHelp = new clsCommand(Help_Click);
      m_CommandSettings = new clsCommand(Settings_Click);
      m_CommandFavorites = new clsCommand(Favorites_Click);
      m_CommandCancelDeviceExchange = new clsCommand(CancelDeviceExchange_Click);
    }

    #region Public properties

    /// <summary>
	/// Gets the ActionList. 
	/// </summary>
	public List<clsAction> ActionList
	{
      get
      {
        return m_ActionList;
      }
      set
      {
        m_ActionList = value;
        OnPropertyChanged("ActionList");
      }
	}

    /// <summary>
    /// Gets the close button visibility.
    /// </summary>
    public Visibility CloseVisible
    {
      get
      {
        // Close is only offered when the addin runs exclusively.
        if (!m_StateMachine.Addin.ExclusiveAddin) return Visibility.Collapsed;
        return Visibility.Visible;
      }
    }

    /// <summary>
    /// The command for the CancelDeviceExchange button.
    /// </summary>
    public ICommand CommandCancelDeviceExchange
    {
      get { return m_CommandCancelDeviceExchange; }
    }

    /// <summary>
    /// The command for Device button.
    /// </summary>
    public ICommand CommandDevice
    {
      get { return m_CommandDevice; }
    }

    /// <summary>
    /// The command for the Favorites button.
    /// </summary>
    public ICommand CommandFavorites
    {
      get { return m_CommandFavorites; }
    }

    /// <summary>
    /// The command for the Help button.
    /// </summary>
    public ICommand CommandHelp
    {
      get { return m_CommandHelp; }
    }

    /// <summary>
    /// The command fo the Settings button..
    /// </summary>
    public ICommand CommandSettings
    {
      get { return m_CommandSettings; }
    }

    /// <summary>
    /// Gets or sets the control initialization active.
    /// </summary>
    public bool ControlInitializationActive
    {
      get { return m_ControlInitializationActive; }
      set
      {
        if (m_ControlInitializationActive != value)
        {
          m_ControlInitializationActive = value;
          OnPropertyChanged("ControlInitializationActive");
        }
      }
    }

    /// <summary>
    /// Gets or sets the state Device button.
    /// </summary>
    public enumButtonState DeviceButtonState
    {
      get { return m_DeviceButtonState; }
      set
      {
        m_DeviceButtonState = value;
        OnPropertyChanged("DeviceButtonState");
      }
    }

    /// <summary>
    /// Gets if the DeviceExchange info is visible or not.
    /// </summary>
    public Visibility DeviceExchangeVisible
    {
      get
      {
        // Hidden both when no clipboard node is held and while the selected row's state is modal,
        // so a modal state always hides the exchange info.
        if (!m_DeviceExchangeActive || IsModalState)
        {
          return Visibility.Collapsed;
        }
        return Visibility.Visible;
      }
    }

    /// <summary>
    /// Gets or sets the state of the Favorites button.
    /// </summary>
    public enumButtonState FavoritesButtonState
    {
      get { return m_FavoritesButtonState; }
      set
      {
        m_FavoritesButtonState = value;
        OnPropertyChanged("FavoritesButtonState");
      }
    }

    /// <summary>
    /// Gets or sets the grid list.
    /// </summary>
    public ObservableCollection<clsMainUIListItem> GridList
    {
      get { return m_GridList; }
    }

    /// <summary>
    /// retruns if the selected State is a modal state or not
    /// </summary>
    public bool IsModalState
    {
      get
      {
        bool mod = false;

        // False when nothing is selected.
        if ((m_SelectedListItem != null) && (m_SelectedListItem.State.Modal))
        {
          mod = true;
        }

        return mod;
      }
    }

    /// <summary>
    /// Gets or sets the MessageBox.
    /// </summary>
    public clsMessageBoxViewModel MessageBox
    {
      get { return m_MessageBox; }
      set
      {
        m_MessageBox = value;
        OnPropertyChanged("MessageBox");
      }
    }

    /// <summary>
    /// Gets or sets the modal action activity.
    /// </summary>
    public bool ModalActionActive
    {
      get
      {
        return m_ModalActionActive;
      }
      set
      {
        if (m_ModalActionActive != value)
        {
          m_ModalActionActive = value;
          OnPropertyChanged("ModalActionActive");
        }
      }
    }

    /// <summary>
    /// Gets or sets the progress.
    /// </summary>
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
          bool visibilitychange = false;
          // ProgressVisible depends only on whether the value is above zero, so its notification
          // is raised only when the old or new value is zero or below; for example 0 to 0.4 and
          // 0.4 to 0 notify it, 0.4 to 0.8 does not.
          if ((m_Progress <= 0) || (value <= 0))
          {
            visibilitychange = true;
          }

          m_Progress = value;
          OnPropertyChanged("Progress");
          if (visibilitychange)
          {
            OnPropertyChanged("ProgressVisible");
          }
        }

      }
    }

    /// <summary>
    /// Gets the progress visibility.
    /// </summary>
    public Visibility ProgressVisible
    {
      get
      {
        Visibility vis = Visibility.Collapsed;
        if (m_Progress > 0)
        {
          vis = Visibility.Visible;
        }

        return vis;
      }
    }

    /// <summary>
    /// Gets or sets the state of the selected.
    /// </summary>
    public clsState SelectedState
    {
      get
      {
        return m_SelectedState;
      }
      set
      {
        if (m_SelectedState != value)
        {
          // Selection from a binding goes through SetSelectedState with nouishow set, so picking a
          // state here updates the list and buttons but does not itself call ShowStateUI.
          SetSelectedState(value, true, true);
        }
      }
    }

    /// <summary>
    /// Gets the selected list item.
    /// </summary>
    public clsMainUIListItem SelectedListItem
    {
      get
      {
        return m_SelectedListItem;
      }
      private set
      {
        if (m_SelectedListItem != value)
        {
          m_SelectedListItem = value;
          OnPropertyChanged("SelectedListItem");
        }

      }
    }

    /// <summary>
    /// Gets or sets the state of the Settings button.
    /// </summary>
    public enumButtonState SettingButtonState
    {
      get { return m_SettingButtonState; }
      set
      {
        m_SettingButtonState = value;
        OnPropertyChanged("SettingButtonState");
      }
    }

    /// <summary>
    /// Gets or sets the visibility the ShortInfo.
    /// </summary>
    public Visibility ShortInfoVisible
    {
      get { return m_ShortInfoVisible; }
      set
      {
        m_ShortInfoVisible = value;
        OnPropertyChanged("ShortInfoVisible");
      }
    }

    /// <summary>
    /// Gets the state statemachine.
    /// </summary>
    public clsStateMachine StateMachine
    {
      get { return m_StateMachine; }
    }

    /// <summary>
    /// Gets or sets the WaitingBox.
    /// </summary>
    public clsWaitingBoxViewModel WaitingBox
    {
      get { return m_WaitingBox; }
      set
      {
        m_WaitingBox = value;
        OnPropertyChanged("WaitingBox");
      }
    }

    #endregion

    #region Public methods

    /// <summary>
    /// Sets the localized language UI.
    /// </summary>
    public void SetLanguage()
    {
    }

    /// <summary>
    /// Sets the state of the selected.
    /// </summary>
    /// <param name="state">The state.</param>
    public void SetSelectedState(clsState state, bool updatelistitem, bool nouishow=false)
    {
      // Nothing happens when the state is already selected, including a repeated null; the
      // IsModalState and DeviceExchangeVisible notifications at the end are then skipped as well.
      if (m_SelectedState != state)
      {
        m_SelectedState = state;
        OnPropertyChanged("SelectedState");
        clsMainUIListItem m_Item = null;
        if (updatelistitem)
        {
          lock (m_GridList)
          {
            // The first row whose State matches wins; a node row comes before its function rows,
            // so this is the node row when one is shown, and m_Item stays null for a state that is
            // not listed.
            foreach (clsMainUIListItem li in m_GridList)
            {
              if (li.State == state)
              {
                m_Item = li;
                break;
              }
            }
          }
          //make a selection only if it is new!
          if (SelectedListItem != m_Item) {
            // Only a different row triggers SetSelectedListItem, which expands the node's
            // functions and selects the matching function row; if SetSelectedListItem is already
            // running, its guard drops this call.
            SelectedListItem = m_Item;
            //if menu entry has been opened automatically, select the menu function item!
            SetSelectedListItem(m_Item);
          }
        }

        // Starts as Disabled only for an empty stack; the switch below overrides it with Active
        // for every state except Settings, Favorites and EditFavorites.
        enumButtonState deviceButtonState = (StateMachine.StateStack.Count > 0) ? enumButtonState.Enabled : enumButtonState.Disabled;
        enumButtonState favoritesButtonState = enumButtonState.Enabled;
        enumButtonState settingButtonState = enumButtonState.Enabled;

        if (m_SelectedState != null)
        {
          // Exactly one of the three buttons becomes Active: Settings for the settings state,
          // Favorites for Favorites and EditFavorites, Device for ImportFavorites and every other
          // state.
          switch (m_SelectedState.State)
          {
            case enumState.Settings:
              settingButtonState = enumButtonState.Active;
              break;

            case enumState.Favorites:
            case enumState.EditFavorites:
              favoritesButtonState = enumButtonState.Active;
              break;

            case enumState.ImportFavorites:
            default:
              deviceButtonState = enumButtonState.Active;
              break;
          }

          DeviceButtonState = deviceButtonState;
          FavoritesButtonState = favoritesButtonState;
          SettingButtonState = settingButtonState;

          ShortInfoVisible = (!string.IsNullOrEmpty(m_SelectedState.ShortInfoText)) ? Visibility.Visible : Visibility.Collapsed;
          ActionList = m_SelectedState.ActionList;
        }
        else
        {
          // With no state the button states are left as they were; only the short info and the
          // action list are cleared.
          ShortInfoVisible = Visibility.Collapsed;
          ActionList = null;
        }
        if (!nouishow) { 
          // m_Item is either null or was found by State == state, so the state UI is shown
          // whenever nouishow is false and state is not null.
          if (m_Item == null || m_Item.State == state) { 
            if (state != null) {
              m_StateMachine.MainUi.ShowStateUI(state, false); 
            }
          }
        }
        // Both depend on the selected row's Modal flag.
        OnPropertyChanged("IsModalState");
        OnPropertyChanged("DeviceExchangeVisible");
      }
    }

    /// <summary>
    /// Sets the selected list item.
    /// We react to following inputs
    /// * selected listitem cannot be null
    /// * listitem "state" selected 
    /// ** remove all ListItems with functions from state machine
    /// ** create a new list item with the details of the selected state
    /// ** display attached ui
    /// ** display attached function ui if any
    /// ** if no function and no attached ui -> return to default ui
    /// * listitem  "function" selected
    /// ** invoke attached function
    /// </summary>
    /// <param name="value">The value.</param>
    public void SetSelectedListItem(clsMainUIListItem value)
    {
      //let's prevent concurrent calls here
      if (m_SetSelectedListItemLocked) return;
      m_SetSelectedListItemLocked = true; //<- lock calls protection
      // Any exception in the body is swallowed by the empty catch and the guard is reset after it,
      // so a failure leaves the list as far as it got and still allows later calls.
      try { 
        clsState state = null;
        if (value != null)
        {
          state = value.State;
          //an own functuion is attached to this state
          if (value.Function != null)
          {
            // A function row runs its function's command and leaves the list untouched; its state
            // is still passed to SetSelectedState below.
            value.Function.Command.Execute(null);
          }
          else
          {
            //remove all list items of functions
            lock (m_GridList)
            {
              // Walks from the end so removing a row does not shift rows not yet visited; this
              // drops function rows of every state, not only the selected one.
              int poscount = m_GridList.Count;
              while (poscount > 0)
              {
                --poscount;

                clsMainUIListItem li = m_GridList[poscount];
                if (li.Function != null)
                {
                  m_GridList.Remove(li);
                }
              }
            
              //if state is not tree-chield -> display function list
              if (state != null)
              {
                // Finds the node row of the selected state and inserts its functions right after
                // it in list order. Example: rows [A, B, C] with B having functions f1, f2 become
                // [A, B, B:f1, B:f2, C].
                for (int i = 0; i < m_GridList.Count; i++)
                {
                  clsMainUIListItem item = m_GridList[i];
                  if (item.State == state) { 
                    if (state.NodeFunctionList == null)
                      break;

                    int poscount2 = i + 1;
                    foreach (clsFunction fx in state.NodeFunctionList)
                    {
                      m_GridList.Insert(poscount2++, new clsMainUIListItem(state, fx));
                    }
                    break;
                  }
                }
              }
            }

            // A restart state is handed to the state machine's SetState instead of having its UI
            // shown here.
            if (state.RestartOnSelect)
            {
              //state is an action, so we have to restart from here.
              m_StateMachine.SetState(state, false);
            }
            else
            {
              // The field is cleared without notification before the search; bindings only hear
              // SelectedListItem again when a matching row is found.
              m_SelectedListItem = null;
              m_StateMachine.MainUi.ShowStateUI(state, false);
              bool found = false;
              //setting the new list item -> select chield
              if (state.SelectedFunction != null)
              {
                lock (m_GridList) { 
                  foreach (clsMainUIListItem gridli in m_GridList)
                  {
                    // A function row is matched by the state's enum value and by IsEqualFunction
                    // against the state's SelectedFunction.
                    if (!gridli.IsFunction || gridli.State.State != state.State || !gridli.Function.IsEqualFunction(state.SelectedFunction)) continue;

                    m_SelectedListItem = gridli;
                    found = true;
                    break;
                  }
                }
                if (found)
                {
                  OnPropertyChanged("SelectedListItem");
                }
              }
              else
              {
                lock (m_GridList) {
                  foreach (clsMainUIListItem gridli in m_GridList)
                  {
                    // Without a selected function, the state's own node row is selected.
                    if (gridli.IsFunction || gridli.State != state)
                    {
                      continue;
                    }

                    m_SelectedListItem = gridli;
                    found = true;
                    break;
                  }
                }
                if (found)
                {
                  OnPropertyChanged("SelectedListItem");
                }
              }
              if (!found)
              {
                // ShowDefaultDtmUi is called after the ShowStateUI call above when no row matched.
                m_StateMachine.MainUi.ShowDefaultDtmUi();
              }
            }
          }
        }
        // Passes updatelistitem false so SetSelectedState does not search the list again; when
        // state differs from the selected one it also updates buttons and action list and calls
        // ShowStateUI again.
        SetSelectedState(state, false, false);
      }
      catch
      { }
      //lock calls protection
      m_SetSelectedListItemLocked = false;
    }

    /// <summary>
    /// Shows the message.
    /// </summary>
    /// <param name="msg">The MSG.</param>
    /// <param name="buttons">The buttons.</param>
    /// <param name="cbactionlist">The cbactionlist.</param>
    public void ShowMessage(string msg, enumMsgBoxButtons buttons, params System.Action[] cbactionlist)
    {
      //Prepare the actions in order to pass it to the MessageBox class.
      List<Action> actionlist = new List<Action>();
      // Callbacks are matched to buttons by position: OK gets cbactionlist[0]; OkCancel and YesNo
      // get [0] and [1]; YesNoCancel gets [0], [1] and [2]. Every button first hides the box, and
      // a missing callback is skipped. Default and cancel point to the second button, except for
      // YesNoCancel, where cancel is the third, and OK, where both are 0.
      enumDialogButtons db = enumDialogButtons.Ok;
      int defaultIndex = 0, cancelIndex = 0;
      switch (buttons)
      {
        case enumMsgBoxButtons.OkCancel:
          defaultIndex = 1;
          cancelIndex = 1;
          db = enumDialogButtons.OkCancel;
          break;
        case enumMsgBoxButtons.YesNo:
          {
            defaultIndex = 1;
            cancelIndex = 1;
            db = enumDialogButtons.YesNo;
          }
          break;
        case enumMsgBoxButtons.YesNoCancel:
          {
            defaultIndex = 1;
            cancelIndex = 2;
            db = enumDialogButtons.YesNoCancel;
          }
          break;
      }

      // The action list is built in the same order as the button labels of
      // clsMessageBoxViewModel.GetButtonStrings, so these three blocks must stay in this order.
      if (buttons == enumMsgBoxButtons.OK || buttons == enumMsgBoxButtons.OkCancel)
      {
        Action action = new System.Action(() =>
          {
            if (MessageBox != null)
            {
              MessageBox.Hide();
              if (cbactionlist != null && cbactionlist.Length > 0)
              {
                cbactionlist[0]();
              }
            }
          });
        actionlist.Add(action);
      }

      if (buttons == enumMsgBoxButtons.YesNo || buttons == enumMsgBoxButtons.YesNoCancel)
      {
        Action action1 = new System.Action(() =>
        {
          if (MessageBox != null)
          {
            MessageBox.Hide();
            if(cbactionlist != null && cbactionlist.Length > 0)
            {
              cbactionlist[0]();
            }
          }
        });

        Action action2 = new System.Action(() =>
        {
          if (MessageBox != null)
          {
            MessageBox.Hide();
            if (cbactionlist != null && cbactionlist.Length > 1)
            {
              cbactionlist[1]();
            }
          }
        });
        actionlist.Add(action1);
        actionlist.Add(action2);
      }

      if (buttons == enumMsgBoxButtons.YesNoCancel || buttons == enumMsgBoxButtons.OkCancel)
      {
        Action action = new System.Action(() =>
        {
          if (MessageBox != null)
          {
            MessageBox.Hide();
            int idx = (buttons == enumMsgBoxButtons.YesNoCancel) ? 2 : 1;
            if (cbactionlist != null && cbactionlist.Length > idx)
            {
              cbactionlist[idx]();
            }
          }
        });
        actionlist.Add(action);
      }

      // Each call creates a new message box view model and replaces the previous one, raising
      // MessageBox so the view rebinds.
      MessageBox = new clsMessageBoxViewModel(StateMachine.Addin.MainLanguage, msg, db, defaultIndex, cancelIndex,
        clsMessageBoxViewModel.CreateCommands(actionlist.ToArray())
        );
      this.MessageBox.Show();
    }

    /// <summary>
    /// Shows the waiting.
    /// </summary>
    /// <param name="title">The title.</param>
    public void ShowWaiting(string title)
    {
      // As with ShowMessage, every call replaces the previous waiting box.
      WaitingBox = new clsWaitingBoxViewModel(title);
      this.WaitingBox.Show();
    }

    #endregion

    #region Private methods

    #region State machine Events

    private void Configuration_PropertyChanged(object sender, PropertyChangedEventArgs e)
    {
      // Rebuilds the whole list from the state stack when the intermediate-state filter changes,
      // renumbering positions from 0; all function rows are dropped and the selected row field is
      // left as it was.
      if (e.PropertyName == "ShowIntermediateState")
      {
        int index = 0;
        lock (m_GridList)
        {
          m_GridList.Clear();

          foreach (clsState state in m_StateMachine.StateStack)
          {
            if (!m_StateMachine.Configuration.ShowIntermediateState && state.IntermediateState)
            {
              continue;
            }

            m_GridList.Add(new clsMainUIListItem(index++, state));
          }
        }
      }
    }

    private void State_PropertyChanged(object sender, PropertyChangedEventArgs e)
    {
      switch (e.PropertyName)
      {
        // Only refreshes the functions of the state whose row is selected.
        case "NodeFunctionList":
          {
            clsState state = (sender) as clsState;
            if (state == null) break;
            if (m_SelectedListItem == null) break;
            if (m_SelectedListItem.State != state) break;
            //remove old
            lock (m_GridList)
            {
              // Walks backward over this state's rows, removing function rows until its node row
              // is reached; the flag records that the node row was found, and poscount is then its
              // index. Example: [A, B, B:f1, B:f2, C] removes both B functions, stops at B with
              // poscount 1, and inserts the new functions from index 2.
              int poscount = m_GridList.Count;
              bool functionRemoved = false;
              while (poscount > 0)
              {
                --poscount;

                clsMainUIListItem li = m_GridList[poscount];
                if (li.State != state) continue;

                //if there is no function, this item is the node item
                if (li.Function == null) { functionRemoved = true; break; }
                //remove functions
                m_GridList.RemoveAt(poscount);
              }

              //a node item was present, insert the functions after it
              if (functionRemoved && state.NodeFunctionList != null) {
                //move one position forward for chield item indexing
                poscount++;

                foreach (clsFunction fx in state.NodeFunctionList)
                {
                  m_GridList.Insert(poscount++, new clsMainUIListItem(state, fx));
                }
              }
            }
          }
          break;
        case "SelectedFunction":
          {
            clsState state = (sender) as clsState;
            //items now can be node items if there are no functions attached
            if (state != null && m_SelectedListItem != null && m_SelectedListItem.State == state)
            {
              // Moves the selection to the function row matching the new SelectedFunction, or to
              // the state's node row when it is null; the row is assigned through the field and
              // announced only when one matched.
              bool found = false;
              lock (m_GridList)
              {
                //set new selection
                if (state.SelectedFunction != null)
                {
                  foreach (var li in m_GridList)
                  {
                    // Any function row whose function IsEqualFunction matches is taken; the row's
                    // state is not compared here.
                    if (!li.IsFunction || !li.Function.IsEqualFunction(state.SelectedFunction))
                      continue;
                    m_SelectedListItem = li;
                    found = true;
                    break;
                  }
                }
                else //there is no function, match node items
                {
                  foreach (var li in m_GridList)
                  {
                    if (li.IsFunction || li.State != state)
                      continue;
                    m_SelectedListItem = li;
                    found = true;
                    break;
                  }
                }
              }
              if (found) OnPropertyChanged("SelectedListItem");
            }
          }
          break;

        default:
          break;
      }
    }

    private void StateMachine_StateAdded(object sender, clsEventArgs<clsState> e)
    {
      // Hidden intermediate states get no row and no PropertyChanged subscription.
      if (!m_StateMachine.Configuration.ShowIntermediateState && e.Parameter.IntermediateState)
      {
        return;
      }

      lock (m_GridList)
      {
        // The new row's position is the number of node rows already present, so function rows do
        // not count; with 3 node rows and 2 function rows it gets 3.
        int pos = 0;
        foreach (clsMainUIListItem item in m_GridList)
        {
          if (!item.IsFunction)
          {
            pos++;
          }
        }
        clsMainUIListItem li = new clsMainUIListItem(pos, e.Parameter);

        // Function list and selection changes of this state then reach State_PropertyChanged;
        // StateRemoved detaches this handler.
        e.Parameter.PropertyChanged += State_PropertyChanged;

        m_GridList.Add(li);
      }
    }

    private void StateMachine_StateChanged(object sender, EventArgs e)
    {
      // A null current state is ignored, so the last selection stays.
      if (m_StateMachine.CurrentState != null)
        SetSelectedState(m_StateMachine.CurrentState, true, false);
    }

    private void StateMachine_StateRemoved(object sender, clsEventArgs<clsState> e)
    {

      bool clearSelectedState = false;
      lock (m_GridList)
      {
        // Walks backward so a state's function rows, which follow its node row, are removed before
        // the node row, and stops once the node row has gone. Each removed row decrements Position
        // of every row after it, unsubscribes from its state and is disposed.
        for (int i = m_GridList.Count - 1; i >= 0; --i)
        {
          clsMainUIListItem li = m_GridList[i];
          if (li.State == e.Parameter)
          {
            for (int j = i + 1; j < m_GridList.Count; j++)
            {
              clsMainUIListItem toMove = m_GridList[j];
              toMove.Position--;
            }

            m_GridList.Remove(li);
            if (m_SelectedListItem == li)
            {
              clearSelectedState = true;
            }

            li.State.PropertyChanged -= State_PropertyChanged;

            li.Dispose();

            if (!li.IsFunction) break;
          }
        }
      }

      // When the removed state's row was selected, the selection is cleared and
      // SetSelectedListItem(null) passes null on to SetSelectedState, which collapses the short
      // info and clears the action list.
      if (clearSelectedState)
      {
        SelectedListItem = null;
        SetSelectedListItem(null);
      }

    }

    #endregion

    #region Events

    private void Model_ClipboardNodeChanged(object sender, EventArgs e)
    {
      // Device exchange is active exactly while the model holds a clipboard node.
      m_DeviceExchangeActive = (m_StateMachine.Model.ClipboardNode != null);

      OnPropertyChanged("DeviceExchangeVisible");
    }

    #endregion

    #region Action handler

    private void CancelDeviceExchange_Click()
    {
      // DeviceExchangeVisible is updated only through Model_ClipboardNodeChanged, not here.
      m_StateMachine.Model.ClipboardNode = null;
    }

    private void Device_Click()
    {
      // Shows the UI of the last state on the stack; with an empty stack the click does nothing.
      if (m_StateMachine.StateStack.Count > 0)
        m_StateMachine.MainUi.ShowStateUI(m_StateMachine.StateStack[m_StateMachine.StateStack.Count - 1], false);
    }

    private void Help_Click()
    {
      // ModalActionActive stays true from before the modal window opens until EndShowModalWindow
      // returns; the finally block resets it even when the call throws, which the empty catch
      // swallows.
      this.ModalActionActive = true;

      try
      {
        IAsyncResult ar = m_StateMachine.Addin.UIKernel.BeginShowModalWindow(clsGuid.GetGuid(false),
                                                (IQuaneVelDescriptor)m_StateMachine.Addin.UIKernel,
                                                (QuaneVelEnumUserinterfaceType)21, "", null, null, null);
        if (ar != null)
        {
          m_StateMachine.Addin.UIKernel.EndShowModalWindow(ar);
        }
      }
      catch
      {
      }
      finally
      {
        this.ModalActionActive = false;
      }
    }

    private void Settings_Click()
    {
      // Only an Enabled button changes state; while it is Active, meaning the settings state is
      // selected, or Disabled, the click is ignored.
      if (SettingButtonState == enumButtonState.Enabled)
        m_StateMachine.SetState(enumState.Settings);
    }

    private void Favorites_Click()
    {
      // Same rule as Settings_Click: an Active or Disabled Favorites button ignores the click.
      if (FavoritesButtonState == enumButtonState.Enabled)
        m_StateMachine.SetState(enumState.Favorites);
    }

    #endregion

    #endregion
  }
}
