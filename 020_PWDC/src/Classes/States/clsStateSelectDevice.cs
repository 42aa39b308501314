/*
 * Shows the devices found by the scan and lets the user pick one. Each opening copies the model's
 * device topology list into this state and preselects its first entry. The Use selected device
 * action stores the selection in the model and asks the state machine for the next state, while
 * Continue goes to DTM selection. A protected constructor lets a derived state reuse this
 * behaviour under another state value.
 */
using PWDC.Classes.Data;

using System;
using System.Collections.Generic;

namespace PWDC.Classes.States {
    // =====================================================================================================
    /// <summary>
    ///  Gerät-Auswahl-Zustand
    /// </summary>
    class clsStateSelectDevice : clsState {
        /// <summary>
        /// Identifier of the use-selected-device action, passed to AddAction below.
        /// </summary>
        public const string CBTUSESELECTEDDEVICE = "btUseSelectedDevice";
        // -----------------------------------------------------------------------------------------------------
        private List<clsTopologyNodeItem> m_DeviceTopologyNodeList;
        private clsTopologyNodeItem m_SelectedNode;

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Konstruktor
        /// </summary>
        /// <param name="statemachine"></param>
        protected clsStateSelectDevice(enumState state, clsStateMachine statemachine)
            : base(state, statemachine) {
            AddAction(new PWDC.Classes.Actions.clsAction(
            statemachine,
            CBTUSESELECTEDDEVICE,
                "Use selected device",
                null,
                () => {
                    // With nothing selected, the action does nothing, so the model's selected
                    // device is left unchanged.
                    if (SelectedNode != null) {
                        Model.SelectedDeviceToplogyNodeItem = SelectedNode;
                        StateMachine.SetNextState(this);
                    }
                })); 
        }
        public clsStateSelectDevice(clsStateMachine statemachine) : this(enumState.SelectDevice, statemachine) { }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird nach jedem Öffnen des Zustandes aufgerufen
        /// </summary>
        /// <returns>0 = Erfolg, 1 = Es wird sofort der nächste Zustand angefragt, 2= Fehler</returns>
        public override enumInitializeSuccess InitializeState() {
            enumInitializeSuccess result = enumInitializeSuccess.Success;

            // A fresh list is assigned on each opening, so the view gets a new instance rather
            // than the model's own list.
            List<clsTopologyNodeItem> devicelist = new List<clsTopologyNodeItem>();

            foreach (clsTopologyNodeItem device in Model.DeviceTopologyNodeList) {
                devicelist.Add(device);
            }
            DeviceTopologyNodeList = devicelist;
            // On an empty list, SelectedNode is not touched and keeps whatever it held before.
            if (devicelist.Count > 0) {
                SelectedNode = devicelist[0];
            }
            return result;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei jedem Druck auf Weiter aufgerufen
        /// </summary>
        public override void HandleState() {
            // Continue goes to DTM selection without writing SelectedNode to the model; only the
            // action above does that.
            StateMachine.SetState(enumState.SelectDtm);
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Liefert die Liste aller verfügbaren Geräte
        /// </summary>
        public List<clsTopologyNodeItem> DeviceTopologyNodeList {
            get {
                return m_DeviceTopologyNodeList;
            }
            // Only this class and derived states can replace the list.
            protected set {
                m_DeviceTopologyNodeList = value;
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Aktueller selektierte Gerät
        /// </summary>
        public clsTopologyNodeItem SelectedNode {
            get {
                return m_SelectedNode;
            }
            set {
                // The change notification is raised on every assignment, even when the same node
                // is set again.
                m_SelectedNode = value;
                OnPropertyChanged("SelectedNode");
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  TyoeOf(UI)
        /// </summary>
        public override Type UIType {
            get {
                return typeof(PWDC.Controls.States.ctrlStateWpfSelectDevice);
            }
        }
    }
}
