/*
 * Drives the add-in's UI as a stack of states. SetState lets the current state leave, pushes stack
 * states onto an observable stack, makes the new state current and initializes it, raising
 * StateAdded, StateChanged and StateRemoved for the bound UI. Transitions are moved onto the GUI
 * thread, and a counter raised by SetBlockState suspends SetState and SetNextState until
 * ResetBlockState balances it. ForcePreviousState, RemoveState and RemoveUntilDestState step back
 * through the stack, errors collect in a single Error state, and Shutdown unwinds the stack before
 * the project settings are saved. A lock guards reads and writes of the stack.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Linq;
using PWDC.Classes.States;
using PWDC.Classes.General;

namespace PWDC.Classes
{
    public class clsStateMachine : PWBaseAddin.BaseClasses.clsBaseClass
    {
        private clsPWAddin m_Addin;
        private Interfaces.IDCUiWrapper m_MainUi;
        private clsConfiguration m_Configuration;
        private clsModel m_Model;
        /// <summary>
        /// Active states, newest last; index 0 is the bottom state that Shutdown keeps.
        /// </summary>
        private System.Collections.ObjectModel.ObservableCollection<clsState> m_StateStack;
        /// <summary>
        /// Can be a state that is not on the stack, or null after a silent removal.
        /// </summary>
        private clsState m_CurrentState;
        /// <summary>
        /// Nesting count: each SetBlockState needs a matching ResetBlockState before SetState or
        /// SetNextState act again.
        /// </summary>
        private int m_Stopped; //Block State-Changes
        /// <summary>
        /// Guards reads and writes of m_StateStack.
        /// </summary>
        private object m_LockObject = new object();

        public clsStateMachine(clsPWAddin addin, PWDC.Interfaces.IDCUiWrapper parent, bool standalonemode)
        {
            // Configuration and model are built first, because the language setup and the start-up
            // choice below read both.
            m_Configuration = new clsConfiguration(addin);
            m_MainUi = parent;
            m_Addin = addin;
            m_Model = new clsModel(this, standalonemode);
            m_StateStack = new System.Collections.ObjectModel.ObservableCollection<clsState>();

            // In sandbox mode, a configured language overrides the add-in's main language.
            if (  m_Addin.SandboxMode
                && m_Configuration.Language != "")
            {
                m_Addin.MainLanguage.SetLanguage(m_Configuration.Language);
            }

            // Start is entered first; the later switch to Favorites needs a non-empty scan list,
            // or ShowLastScan together with an auto-saved template.
            SetState(enumState.Start);
            //Automatisch in die Favoritenansicht wechseln, sobal eine Verbindung existiert
            if (m_Model.MyScanList.Count > 0 ||
                (m_Configuration.ShowLastScan && m_Model.AutoSaveTemplate != null))
            {
                SetState(enumState.Favorites);
            }
        }

        /// <summary>
        /// Disposes the model only when disposing, then raises the block counter so no later
        /// transition runs on the disposed machine.
        /// </summary>
        protected override bool Dispose(bool disposing)
        {
            if (disposing && m_Model != null)
            {
                m_Model.Dispose();
            }
            m_Model = null;

            SetBlockState();

            return base.Dispose(disposing);
        }


        /// <summary>
        /// Collects the states bound to the node under the lock, then updates them after releasing
        /// it, so SetProjectNodeFunctionList runs without the lock held.
        /// </summary>
        public void SetFunctionList(JALREFEN.Interfaces.IQuaneVelProjectNode node)
        {
            List<clsState> states = new List<clsState>();
            lock (m_LockObject)
            {
                foreach (clsState state in m_StateStack)
                {
                    if (state.FunctionProjectNodeId == node.Id)
                    {
                        states.Add(state);
                    }
                }
            }

            foreach (clsState state in states)
            {
                state.SetProjectNodeFunctionList(node);
            }
        }

        public void SetLanguage()
        {
            lock (m_LockObject)
            {
                foreach (clsState slist in m_StateStack)
                {
                    slist.SetLanguage();
                }
            }

            // The current state needs its own update only when it is not a stack state; a stack
            // state was already updated in the loop.
            if (m_CurrentState != null && !m_CurrentState.StackState)
            {
                m_CurrentState.SetLanguage();
            }
        }

        /// <summary>
        /// Decrements the block counter but never below zero, so an extra reset cannot make a later
        /// block ineffective.
        /// </summary>
        public void ResetBlockState()
        {
            lock (m_LockObject)
            {
                m_Stopped--;
                if (m_Stopped < 0) m_Stopped = 0;
            }
        }

        public void SetBlockState()
        {
            lock (m_LockObject)
            {
                m_Stopped++;
            }
        }

        /// <summary>
        /// Looks only at the stack, so a current non-stack state of that kind is not found.
        /// </summary>
        public bool StateStackContains(enumState state)
        {
            bool contains = false;
            lock (m_LockObject)
            {
                foreach (clsState slist in m_StateStack)
                {
                    if (slist.State == state)
                    {
                        contains = true;
                        break;
                    }
                }
            }

            return contains;
        }

        /// <summary>
        /// Returns the lowest stacked state of that kind, or null.
        /// </summary>
        public clsState GetStateStackItem(enumState state)
        {
            clsState state_found = null;
            lock (m_LockObject)
            {
                foreach (clsState slist in m_StateStack)
                {
                    if (slist.State == state)
                    {
                        state_found = slist;
                        break;
                    }
                }
            }

            return state_found;
        }

        /// <summary>
        /// Maps a state kind to a new instance and always enters it with forcenew; kinds without a
        /// case, Error among them, go to SetStateError instead.
        /// </summary>
        public void SetState(enumState newstate)
        {
            clsState state = null;
          
            switch (newstate)
            {
                case enumState.Dashboard: state = new States.clsStateDashboard(this); break;
                case enumState.Favorites: state = new States.clsStateFavorites(this); break;
                case enumState.EditFavorites: state = new States.clsStateEditFavorites(this); break;
                case enumState.ImportFavorites: state = new States.clsStateImportFavorites(this); break;
                case enumState.Settings: state = new States.clsStateSettings(this); break;
                case enumState.Start: state = new States.clsStateStart(this); break;
                case enumState.Search: state = new States.clsStateSearch(newstate, this); break;
                case enumState.SearchBridge: state = new States.clsStateSearchBridge(newstate, this); break;
                case enumState.SelectBridgeDevice: state = new States.clsStateSelectBridgeDevice(newstate, this); break;
                case enumState.SelectCommunication: state = new States.clsStateSelectCommunication(this); break;
                case enumState.DeviceParameter: state = new States.clsStateDeviceParameter(this); break;
                case enumState.CommunicationParameter: state = new States.clsStateCommunicationParameter(this); break;
                case enumState.SelectDevice: state = new States.clsStateSelectDevice(this); break;
                case enumState.SelectDtm: state = new States.clsStateSelectDtm(this); break;
                case enumState.RefreshDeviceCatalogue: state = new States.clsStateRefreshDeviceCatalogue(this); break;
                case enumState.PrepareDeviceExchange: state = new States.clsStatePrepareDeviceExchange(this); break;
                default: SetStateError(false, "Unknown state: " + newstate.ToString(), ""); break;
            }

            if (state != null)
            {
                SetState(state, true);
            }
        }

        /// <summary>
        /// Core transition. It does nothing while blocked or when the given state is already
        /// current. Passing null re-enters the top of the stack without calling LeaveState or
        /// pushing anything.
        /// </summary>
        public void SetState(clsState state, bool forcenew)
        {
            bool error = false;
            bool wasparam = true;

            if (m_Stopped == 0 && state != m_CurrentState)
            {
                //Call the Dispatcher...
                if (m_Addin.UIKernel.GUIThreadInvoker.InvokeRequired)
                {
                    m_Addin.UIKernel.GUIThreadInvoker.BeginInvoke(new Action<clsState, bool>(SetState), state, forcenew);
                    return;
                }

                try
                {
                    lock (m_LockObject)
                    {
                        if (state == null)
                        {
                            wasparam = false;
                            if (m_StateStack.Count > 0)
                            {
                                state = m_StateStack[m_StateStack.Count - 1];
                            }
                        }
                    }

                    //Notify current state. If this state has a new target-state, this state has been added -> error = true
                    if (m_CurrentState != null && wasparam && state != null)
                    {
                        // A non-stack state entered over a stack state leaves the current state in
                        // place; every other combination asks the current state to leave, and a
                        // false answer cancels the whole transition.
                        if (state.StackState || !m_CurrentState.StackState)
                        {
                            error = !m_CurrentState.LeaveState();
                        }
                    }


                    //No new state from current state ??
                    if (!error)
                    {
                        if (wasparam && state != null && state.StackState)
                        {
                            clsState state_insert = null;
                            // Unique states are matched by kind, not by instance: an existing
                            // state of the same kind becomes the insert point.
                            if (state.UniqueState)
                            {
                                lock (m_LockObject)
                                {
                                    foreach (clsState slist in m_StateStack)
                                    {
                                        if (slist.State == state.State)
                                        {
                                            state_insert = slist;
                                            break;
                                        }
                                    }
                                }
                            }

                            //State already there ??
                            if (state_insert != null)
                            {
                                List<clsState> removed_states = new List<clsState>();

                                lock (m_LockObject)
                                {
                                    // Pops from the top down to the existing instance, and with
                                    // forcenew removes that one too. For example, if Favorites is
                                    // unique, stack Start, Favorites, Search, Dashboard and a new
                                    // Favorites with forcenew loses Dashboard, Search and the old
                                    // Favorites, then gets the new one: Start, Favorites. Without
                                    // forcenew only Dashboard and Search go, and nothing is
                                    // pushed.
                                    for (int i = m_StateStack.Count - 1; i >= 0; i--)
                                    {
                                        clsState slist = m_StateStack[i];
                                        if (slist == state_insert)
                                        {
                                            if (!forcenew) break;

                                            removed_states.Add(slist);
                                            break;
                                        }
                                        else
                                        {
                                            removed_states.Add(slist);
                                        }
                                    }
                                }

                                foreach (clsState slremove in removed_states)
                                {
                                    // Removed with blockchangestate, so no StateChanged fires for
                                    // the intermediate stacks.
                                    RemoveState(slremove, true);
                                }
                            }

                            if (state_insert == null || forcenew)
                            {
                                //State-Override beim letzten State ?
                                bool add_state = true;
                                // A non-unique state is skipped only when this same instance is
                                // already stacked, so re-entering it pushes no duplicate.
                                if (!state.UniqueState)
                                {
                                    foreach (clsState s in m_StateStack)
                                    {
                                        if (s == state)
                                        {
                                            add_state = false;
                                        }
                                    }
                                }

                                if (add_state)
                                {
                                    lock (m_LockObject)
                                    {
                                        m_StateStack.Add(state);
                                    }
                                    OnStateAdded(new clsEventArgs<clsState>(state));
                                }
                            }
                        }


                        // Made current before InitializeState, so the state is already current
                        // while it initializes.
                        m_CurrentState = state;

                        // StateChanged fires only if initialization succeeded and the state is
                        // still current, since InitializeState may have started another
                        // transition; a null state, from an empty stack, is made current and
                        // reported at once.
                        if (state == null || state.InitializeState() == enumInitializeSuccess.Success)
                        {
                            if (m_CurrentState == state) OnStateChanged(new EventArgs());
                        }
                    }
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// Returns to the state stacked just below the given one. If the given state is not stacked
        /// or lies at the bottom, nothing switches, though with removestate a bottom state is still
        /// removed.
        /// </summary>
        public void ForcePreviousState(clsState state, bool removestate = false, bool prevstateforcenew = true)
        {
            if (state != null)
            {
                clsState prev_state = null;
                bool found = false;
                lock (m_LockObject)
                {
                    for (int i = m_StateStack.Count - 1; i >= 0; i--)
                    {
                        if (m_StateStack[i] == state)
                        {
                            found = true;
                            if (i > 0)
                            {
                                prev_state = m_StateStack[i - 1];
                            }
                            break;
                        }
                    }
                }
                
                if (found)
                {
                    // This removal is not silent: it raises StateChanged and makes the stack top
                    // current before the switch below.
                    if (removestate) RemoveState(state);
                }

                if (prev_state != null)
                {
                    if (prevstateforcenew)
                    {
                        // Goes through SetState, so LeaveState, unique-state popping and
                        // InitializeState apply, and a unique previous state is popped and pushed
                        // again as the same instance; if the removal above already made it
                        // current, SetState ignores it.
                        SetState(prev_state, prevstateforcenew);
                    }
                    else
                    {
                        // Switches without LeaveState, InitializeState or the block counter and
                        // only announces the change.
                        m_CurrentState = prev_state;
                        OnStateChanged(new EventArgs());
                    }
                }
            }
        }

        public void SetStateUserWindow(JALREFEN.Interfaces.IQuaneVelDescriptor source, JALREFEN.Interfaces.IQuaneVelControl ctrl)
        {
            // Each call creates a new DTM window state for the given control and enters it with
            // forcenew.
            clsStateDTMWindow state = new clsStateDTMWindow(this, source, ctrl);

            SetState(state, true);
        }

        public void SetStateError(bool removeprevstate, string errortext, string errordesc="")
        {
            // Only one Error state is kept: if one is stacked, the message is added to it and no
            // transition happens.
            States.clsStateError state = GetStateStackItem(enumState.Error) as clsStateError;
            if (state == null)
            {
                clsState rem_state = null;
                lock (m_LockObject)
                {
                    if (removeprevstate && m_StateStack.Count > 0)
                    {
                        rem_state = m_StateStack[m_StateStack.Count - 1];
                    }
                }
                // With removeprevstate, the top of the stack is dropped silently before the error
                // state is entered.
                if (rem_state != null) RemoveState(rem_state, true);

                SetState(new States.clsStateError(this, errortext, errordesc), true);
            }
            else
            {
                state.AddError(errortext, errordesc);
            }
        }

        /// <summary>
        /// Lets a state continue its own flow through HandleState. A unique oldstate first has
        /// every state above it popped silently, while a non-unique one keeps them. Without
        /// oldstate the top of the stack is used, and an empty stack falls back to Start. Nothing
        /// happens while blocked.
        /// </summary>
        public void SetNextState(clsState oldstate = null)
        {
            if (m_Stopped == 0)
            {
                if (oldstate != null)
                {
                    if (oldstate.UniqueState)
                    {
                        List<clsState> removed_states = new List<clsState>();
                        lock (m_LockObject)
                        {
                            for (int i = m_StateStack.Count - 1; i >= 0; i--)
                            {
                                clsState slist = m_StateStack[i];
                                if (slist == oldstate) break;
                                removed_states.Add(slist);
                            }
                        }

                        foreach (clsState slremove in removed_states)
                        {
                            RemoveState(slremove, true);
                        }
                    }
                }
                else
                {
                    lock (m_LockObject)
                    {
                        if (m_StateStack.Count > 0)
                        {
                            oldstate = m_StateStack[m_StateStack.Count - 1];
                        }
                    }
                }

                if (oldstate != null)
                {
                    oldstate.HandleState();
                }
                else
                {
                    SetState(enumState.Start);
                }
            }
        }

        /// <summary>
        /// Pops every state above the bottom one, then raises the block counter so no transition
        /// runs while the model saves the project settings.
        /// </summary>
        public void Shutdown()
        {
            clsState state = null;
            lock (m_LockObject)
            {
                if (m_StateStack.Count > 0)
                {
                    state = m_StateStack[0];
                }
            }

            RemoveUntilDestState(state);

            SetBlockState();

            //Save project settings...
            m_Model.ProjectShutdown();
        }

        /// <summary>
        /// Removes the lowest Error state and announces the change, making the stack top current if
        /// needed.
        /// </summary>
        public void RemoveErrorState()
        {
            clsState state = null;
            lock (m_LockObject)
            {
                foreach (clsState slist in m_StateStack)
                {
                    if (slist.State == enumState.Error)
                    {
                        state = slist;
                        break;
                    }
                }
            }

            if (state != null)
            {
                RemoveState(state, false);
            }
        }

        /// <summary>
        /// Removes by reference and does nothing for a state that is not stacked; LeaveState is not
        /// called.
        /// </summary>
        public void RemoveState(clsState state, bool blockchangestate = false)
        {
            clsState removed_state = null;

            lock (m_LockObject)
            {
                foreach (clsState slist in m_StateStack)
                {
                    if (slist == state)
                    {
                        m_StateStack.Remove(slist);
                        removed_state = slist;
                        break;
                    }
                }
            }

            if (removed_state != null)
            {
                // Current is cleared when it is the removed state or is itself a stack state, so a
                // current non-stack state survives the removal of a stacked one.
                if (removed_state == m_CurrentState)
                {
                    m_CurrentState = null;
                }
                else if (m_CurrentState != null && m_CurrentState.StackState)
                {
                    m_CurrentState = null;
                }
                OnStateRemoved(new clsEventArgs<clsState>(removed_state));

                // With blockchangestate, current may stay null and no StateChanged fires until a
                // later transition.
                if (!blockchangestate)
                {
                    if (m_CurrentState == null && m_StateStack.Count > 0)
                    {
                        m_CurrentState = m_StateStack[m_StateStack.Count - 1];
                    }
                    OnStateChanged(new EventArgs());
                }
            }
        }

        /// <summary>
        /// Pops the top state silently until the given state is on top, which stays; if it is null
        /// or not stacked, the whole stack is emptied.
        /// </summary>
        public void RemoveUntilDestState(clsState state)
        {
            clsState last_state = null; 

            do
            {
                lock (m_LockObject)
                {
                    if (m_StateStack.Count > 0)
                    {
                        last_state = m_StateStack[m_StateStack.Count - 1];
                    }
                    else
                    {
                        last_state = null;
                    }

                    if (last_state != null && last_state == state) last_state = null; //abort
                }

                if (last_state != null)
                {
                    RemoveState(last_state, true);
                }

            } while (last_state != null);
        }

        //Interfaces fuer XAML-Databinding !!
        public Interfaces.IDCUiWrapper MainUi { get { return m_MainUi; } }

        //Eigene Klassen
        public clsConfiguration Configuration { get { return m_Configuration; } }
        public clsModel Model { get { return m_Model; } }
        /// <summary>
        /// Returns the live collection for data binding, not a copy, so changes made through it
        /// raise none of this class's events.
        /// </summary>
        public System.Collections.ObjectModel.ObservableCollection<clsState> StateStack
        {
            get
            {             
                return m_StateStack;
            }
        }
        public clsPWAddin Addin { get { return m_Addin; } }
        public clsState CurrentState { get { return m_CurrentState; } }

        #region events
        public event EventHandler<clsEventArgs<clsState>> StateAdded;
        public event EventHandler StateChanged;
        public event EventHandler<clsEventArgs<clsState>> StateRemoved;
        /// <summary>
        /// Each raiser copies the handler to a local first, so an unsubscribe between the null
        /// check and the call cannot cause a null invoke.
        /// </summary>
        protected void OnStateAdded(clsEventArgs<clsState> e)
        {
            EventHandler<clsEventArgs<clsState>> handler = StateAdded;
            if (handler != null) handler(this, e);
        }
        protected void OnStateChanged(EventArgs e)
        {
            EventHandler handler = StateChanged;
            if (handler != null) handler(this, e);
        }
        protected void OnStateRemoved(clsEventArgs<clsState> e)
        {
            EventHandler<clsEventArgs<clsState>> handler = StateRemoved;
            if (handler != null) handler(this, e);
        }
        #endregion
    }
}
