using PWDC.Classes.Data;
using PWDC.Classes.General;

using PWBaseAddin.TopologyScan.Classes;

using System.Collections.Generic;

namespace PWDC.Classes.States {
    // =====================================================================================================
    /// <summary>
    ///  Scannen-Zustand
    /// </summary>
    class clsStateSearchBase : clsStateWaitDialog {
        // -----------------------------------------------------------------------------------------------------
        private bool m_BridgeMode = false;
        private clsTopologyNode m_CommunicationTopologyNode = null;

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Konstruktor
        /// </summary>
        /// <param name="state"></param>
        /// <param name="statemachine"></param>
        public clsStateSearchBase(enumState state, clsStateMachine statemachine)
            : base(state, statemachine) {
            // Selecting this state again restarts it, so a new scan runs each time it is entered.
            RestartOnSelect = true;
            PersistentDataChange = true;
            // Unlike the plain wait dialog, the scan state is put on the state stack.
            StackState = true;
            // The same class serves both the device scan and the bridge scan; the state value
            // decides which scan engine is used.
            m_BridgeMode = (state == enumState.SearchBridge);
            Title = this.Addin.GetText(enumTextItem.ScanActive);
            // Shows the channel already being scanned, if any, before the first ScanNodeStart
            // event arrives.
            SetDescription(Model.CurrentScanTopologyNode);
            // These handlers are attached in the constructor and never detached here, so they last
            // as long as the model keeps this state alive.
            Model.ScanProgress += Model_ScanProgress;
            Model.ScanNodeStart += Model_ScanNodeStart;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Erstellt eine Liste mit dierkt am Communication hängenden Knoten
        /// </summary>
        /// <param name="nodelist"></param>
        /// <returns></returns>
        protected List<clsTopologyNodeItem> GetScanNodeList(List<clsTopologyNode> nodelist) {
            List<clsTopologyNodeItem> availabledevices = new List<clsTopologyNodeItem>();
            clsScanEngine scanenginbe = null;

            if (m_BridgeMode) {
                scanenginbe = Model.ScanEngineBridge;
            }
            else {
                scanenginbe = Model.ScanEngineDevice;
            }
            // Only nodes directly under the communication node are taken; a gateway is replaced by
            // its own direct children, one level deep only.
            foreach (clsTopologyNode node in scanenginbe.NodeList) {
                // Reference comparison: while no scan has started, m_CommunicationTopologyNode is
                // null, so only nodes without a parent would match.
                if (node.Parent == m_CommunicationTopologyNode) {
                    if (node.NodeType == enumTopologyNodeType.Gateway) {
                        foreach (clsTopologyNode subnode in scanenginbe.NodeList) {
                            if (subnode.Parent == node) {
                                availabledevices.Add(new clsTopologyNodeItem(Model, subnode));
                            }
                        }
                    }
                    else {
                        availabledevices.Add(new clsTopologyNodeItem(Model, node));
                    }
                }
            }
            return availabledevices;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Startet den Scan
        /// </summary>
        protected bool StartScan() {
            bool result = false;

            // A null result means the scan could not start; the node is kept because
            // GetScanNodeList and HandleState use it later.
            m_CommunicationTopologyNode = Model.StartScan(m_BridgeMode);
            if (m_CommunicationTopologyNode != null) {
                result = true;
            }
            return result;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird vor dem verlassen des Zustandes aufgerufen
        /// </summary>
        /// <returns>true = den Zustand kann verlassen werden, false = der Zustand kann NICHT verlassen werden</returns>
        public override bool LeaveState() {
            return base.LeaveState();
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei jedem Druck auf Weiter aufgerufen
        /// </summary>
        public override void HandleState() {
            // Cleared after derived classes have read the scan result, so a later HandleState does
            // not reuse a finished scan.
            m_CommunicationTopologyNode = null;
            base.HandleState();
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird nach jedem Öffnen des Zustandes aufgerufen
        /// </summary>
        /// <returns>0 = Erfolg, 1 = Es wird sofort der nächste Zustand angefragt, 2= Fehler</returns>
        public override enumInitializeSuccess InitializeState() {
            enumInitializeSuccess result = enumInitializeSuccess.Success;

            // Takes over the current progress text so a reopened dialog does not show empty text
            // until the next progress event.
            StateText1 = Model.CurrentScanProgress;
            return result;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird beim Druck auf den Cancel-Button ausgelöst
        /// </summary>
        protected override void OnCancel() {
            clsScanEngine scanengine = null;

            if (m_BridgeMode) {
                scanengine = Model.ScanEngineBridge;
            }
            else {
                scanengine = Model.ScanEngineDevice;
            }
            // Cancel only asks the engine to stop; the state change follows from the result the
            // scan reports.
            if (scanengine != null) {
                scanengine.StopScan();
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Liefert den TopologyNode am dem andere Geräte hängen
        /// </summary>
        protected clsTopologyNode CommunicationTopologyNode {
            get {
                return m_CommunicationTopologyNode;
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Setzt die Beschreibung des gerade gescannten Kanals
        /// </summary>
        /// <param name="node"></param>
        private void SetDescription(clsTopologyNode node) {
            if (node != null) {
                StateText2 = this.Addin.GetText(enumTextItem.ScanChannel, node.DeviceName);
            }
            else {
                // Null node means no channel is active, so the second line is cleared.
                StateText2 = "";
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Event für den Wechsel des Scanprogress.
        ///  z.B. 40% scanning from SMC. 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Model_ScanProgress(object sender, clsReadonlyEventArgs<string> e) {
            StateText1 = e.Parameter;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Setzt den Zielpfad des Kanals
        /// </summary>
        private void Model_ScanNodeStart(object sender, clsReadonlyEventArgs<clsTopologyNode> e) {
            SetDescription(e.Parameter);
        }

    }
}
