/*
 * Represents the device parameter step. On opening it loads the device DTM through the model and,
 * once that succeeds, shows the function list of the selected device project node. While it is
 * shown, the user can save the scan as a favourite or, if the configuration allows it, start a
 * device exchange; Continue returns to the start state. The load succeeds at most once per
 * instance, because m_Initialized stays true afterwards and later openings skip the load.
 */
using PWDC.Classes.Data;

using System;

namespace PWDC.Classes.States {
    // =====================================================================================================
    class clsStateDeviceParameter : clsState {
        // -----------------------------------------------------------------------------------------------------
        private bool m_Initialized = false;

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Konstruktor
        /// </summary>
        public clsStateDeviceParameter(clsStateMachine statemachine)
            : base(enumState.DeviceParameter, statemachine) {
            CachedUISupported = true;
            AddAction(new PWDC.Classes.Actions.clsAction(
                statemachine,
                "btSaveAsFavorite",
                "Save as favorite",
                null,
                () => { statemachine.Model.MyScanSave(); }));
            // Read only once, at construction, so a later change to the configuration does not add
            // or remove the exchange button on this instance.
            if (StateMachine.Configuration.ExchangeDeviceSupported) {
                AddAction(new PWDC.Classes.Actions.clsAction(
                statemachine,
                "btExchangeDevice",
                "Device exchange",
                null,
                () => { statemachine.SetState(enumState.PrepareDeviceExchange); }));
            }
        }
        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  TyoeOf(UI)
        /// </summary>
        public override Type UIType {
            get {
                return typeof(PWDC.Controls.States.ctrlStateWpfDeviceParameter);
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird nach jedem Öffnen des Zustandes aufgerufen
        /// </summary>
        /// <returns>0 = Erfolg, 1 = Es wird sofort der nächste Zustand angefragt, 2= Fehler</returns>
        public override enumInitializeSuccess InitializeState() {
            enumInitializeSuccess result = enumInitializeSuccess.Success;

            // A failed load leaves m_Initialized false, so the next opening calls DeviceDtmLoad
            // again; after a success this whole block is skipped.
            if (m_Initialized == false) {
                m_Initialized = Model.DeviceDtmLoad();
                // The template is reset after every load attempt, whether the load succeeded or
                // not.
                Model.MyScanResetTemplate();
                if (m_Initialized == true) {
                    SetProjectNodeFunctionList(Model.SelectedDeviceProjectNode, true);
                }
                else {
                    // Failed tells the state machine that this state could not be opened.
                    result = enumInitializeSuccess.Failed;
                }
            }
            return result;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei einem Sprachwechsel aufgerufen
        /// </summary>
        public override void SetLanguage() {
            base.SetLanguage();
            // The function list is refreshed only when a device project node exists; otherwise
            // only the base texts change.
            if (Model.SelectedDeviceProjectNode != null) {
                SetProjectNodeFunctionList(Model.SelectedDeviceProjectNode, true);
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei jedem Druck auf Weiter aufgerufen
        /// </summary>
        public override void HandleState() {
            // Continue always leads back to the start state, which then chooses between
            // communication selection and communication parameters.
            enumState nextstate = enumState.Start;

            StateMachine.SetState(nextstate);
        }
    }
}
