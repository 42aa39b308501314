using PWDC.Classes.Data;

using System;

namespace PWDC.Classes.States {
    // =====================================================================================================
    /// <summary>
    ///  Communication-Parameter-Zustand
    /// </summary>
    class clsStateCommunicationParameter : clsState {
        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Konstruktor
        /// </summary>
        /// <param name="statemachine"></param>
        public clsStateCommunicationParameter(clsStateMachine statemachine)
            : base(enumState.CommunicationParameter, statemachine) {
            // Cached UI keeps the entered parameters when the state is left and opened again.
            CachedUISupported = true;
            PersistentDataChange = true;
            AddAction(new PWDC.Classes.Actions.clsAction(
                    statemachine,
                    "btContinueSearch",
                    "Continue search",
                    null,
                    () => { statemachine.SetNextState(this); }));
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  TyoeOf(UI)
        /// </summary>
        public override Type UIType {
            get {
                return typeof(PWDC.Controls.States.ctrlStateWpfCommunicationParameter);
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird nach jedem Öffnen des Zustandes aufgerufen
        /// </summary>
        /// <returns>0 = Erfolg, 1 = Es wird sofort der nächste Zustand angefragt, 2= Fehler</returns>
        public override enumInitializeSuccess InitializeState() {
            enumInitializeSuccess result = enumInitializeSuccess.Success;

            // The function list is set up before a possible jump so it is ready when the user
            // comes back.
            SetProjectNodeFunctionList(Model.CommunicationProjectNode, false);

            // Gibt es schon das Template mit dem Device?
            if ((Model.MyScanTemplate != null)) {
                // A saved template skips this page: scannable hardware goes to the scan, other
                // hardware to driver selection.
                IntermediateState = true;
                if (Model.CommunicationItem.Scanable) {
                    StateMachine.SetState(enumState.Search);
                    result = enumInitializeSuccess.SuccessStateChanged;
                }
                else {
                    StateMachine.SetState(enumState.SelectDtm);
                    result = enumInitializeSuccess.SuccessStateChanged;
                }
            }
            // oder gibt es schon schon ein DTM für das ausgesuchte Communication?
            else {
                // Hardware that is ready to use, or has no edit UI, needs no parameters and goes
                // straight to the scan.
                if (Model.CommunicationItem.PWDCInfo.ReadyToUse || (clsModel.HasEditUi(StateMachine.Addin, Model.CommunicationProjectNode) == false)) {
                    IntermediateState = true;
                    StateMachine.SetState(enumState.Search);
                    result = enumInitializeSuccess.SuccessStateChanged;
                }
            }
            return result;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird vor dem verlassen des Zustandes aufgerufen
        /// </summary>
        /// <returns>true = den Zustand kann verlassen werden, false = der Zustand kann NICHT verlassen werden</returns>
        public override bool LeaveState() {
            // Leaving is refused when the control will not close.
            return StateMachine.MainUi.CloseControl(this);
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei jedem Druck auf Weiter aufgerufen
        /// </summary>
        public override void HandleState() {
            enumState nextstate = enumState.Search;
            // An already chosen device skips scan and driver selection.
            if (Model.UserSelectedDeviceNode != null) {
                nextstate = enumState.DeviceParameter;
            }
            else {
                if (Model.CommunicationItem.Scanable == false) {
                    nextstate = enumState.SelectDtm;
                }
            }
            // The communication settings are saved as an autosave template before going on, so a
            // restart can skip these steps.
            Model.MyScansCreateAutosaveTemplate(PWDC.Classes.Data.DataFile.enumTemplateSaveMode.Communication);
            StateMachine.SetState(nextstate);
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei einem Sprachwechsel aufgerufen
        /// </summary>
        public override void SetLanguage() {
            base.SetLanguage();
            SetProjectNodeFunctionList(Model.CommunicationProjectNode, false);
        }
    }

}
