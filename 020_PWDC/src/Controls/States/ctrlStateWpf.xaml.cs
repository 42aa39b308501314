/*
 * Base user control for the per-state screens that ctrlMainUI hosts. Initialize must be called
 * once after construction. It captures the state machine, its model and addin, and the given
 * state, binds the control to that state, lets subclasses run their setup, and then applies the
 * addin's main language. Subclasses override the virtual hooks that the host calls while switching
 * states. They raise StateDone to make the host advance the state machine.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using PWDC.Classes;
using PWDC.Classes.States;

namespace PWDC.Controls.States
{
    /// <summary>
    /// Base class for the user interfaces of the states
    /// </summary>
    public class ctrlStateWpf : ctrlBaseWpf
    {

        // Defines the state machine
        private clsStateMachine m_StateMachine;

        // Defines the current Model
        private clsModel m_Model;

        // Defines the current state
        private clsState m_State;

        // Defines the current addin
        private clsPWAddin m_Addin;


        public ctrlStateWpf()
            : base()
        {
            
        }

        public void Initialize(clsStateMachine statemachine, clsState state)
        {
            // The fields are filled before SetDataContext and OnInitialized run, so overrides can
            // already use Model, State, StateMachine and Addin.
            this.m_StateMachine = statemachine;
            this.m_Model = statemachine.Model;
            this.m_State = state;
            this.m_Addin = statemachine.Addin;

            SetDataContext();
            OnInitialized();

            SetLanguage(m_Addin.MainLanguage);
        }

        protected virtual void SetDataContext()
        {
            DataContext = this.m_State;
        }

        protected virtual void OnInitialized()
        {

        }

        public virtual void ReactivateUI()
        {
        }

        public virtual void FullfillPreconditions()
        {
        }

        /// <summary>
        /// Returning false vetoes leaving the state: ctrlMainUI then calls ReactivateUI and keeps
        /// this control shown.
        /// </summary>
        public virtual bool Terminate()
        {
            return true;
        }



        #region Events

        public event EventHandler StateDone;

        protected void OnStateDone(EventArgs e)
        {
            EventHandler handler = StateDone;
            if (handler != null) handler(this, e);
        }

        #endregion

        #region Properties

        public clsModel Model
        {
            get
            {
                return this.m_Model;
            }
        }

        public clsStateMachine StateMachine
        {
            get
            {
                return this.m_StateMachine;
            }
        }

        public clsState State
        {
            get
            {
                return this.m_State;
            }
        }

        public clsPWAddin Addin
        {
            get
            {
                return this.m_Addin;
            }
        }


        #endregion

    }
}
