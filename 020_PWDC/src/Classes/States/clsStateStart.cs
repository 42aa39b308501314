/*
 * Start step of the wizard. Continue goes to the communication parameters when a scan template
 * already exists, and to communication selection otherwise.
 */
using PWDC.Classes.Data;

using System;

namespace PWDC.Classes.States {
    // =====================================================================================================
    /// <summary>
    ///  Start-Zustand
    /// </summary>
    class clsStateStart : clsState {

        public clsStateStart(clsStateMachine statemachine)
            : base(enumState.Start, statemachine) {
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  TyoeOf(UI)
        /// </summary>
        public override Type UIType {
            get {
                return typeof(PWDC.Controls.States.ctrlStateWpfStart);
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei jedem Druck auf Weiter aufgerufen
        /// </summary>
        public override void HandleState() {
            enumState nextstate = enumState.CommunicationParameter;

            // Example: a null MyScanTemplate sends the user to SelectCommunication; any non-null
            // template goes to CommunicationParameter, which may itself skip further ahead.
            if (Model.MyScanTemplate == null) {
                nextstate = enumState.SelectCommunication;
            }
            StateMachine.SetState(nextstate);
        }
    }

}
