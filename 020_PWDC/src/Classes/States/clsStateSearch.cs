/*
 * Runs the device scan step and, once the scan has finished, decides where the wizard goes next.
 * On opening it either jumps straight to the device parameters, when a template and a
 * user-selected device already exist, or removes the bridge DTM and starts a scan through the base
 * class. On Continue it inspects the communication node returned by that scan. Devices found lead
 * to bridge search, DTM selection or device selection, while a failed or empty scan leads to the
 * error state.
 */
using PWDC.Classes.Data;

using PWBaseAddin.TopologyScan.Classes;

using System.Collections.Generic;

namespace PWDC.Classes.States {
    // =====================================================================================================
    /// <summary>
    ///  Scannen-Zustand
    /// </summary>
    class clsStateSearch : clsStateSearchBase {
        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Konstruktor
        /// </summary>
        /// <param name="state"></param>
        /// <param name="statemachine"></param>
        public clsStateSearch(enumState state, clsStateMachine statemachine)
            : base(state, statemachine) {
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird nach jedem Öffnen des Zustandes aufgerufen
        /// </summary>
        /// <returns>0 = Erfolg, 1 = Es wird sofort der nächste Zustand angefragt, 2= Fehler</returns>
        public override enumInitializeSuccess InitializeState() {
            enumInitializeSuccess result = enumInitializeSuccess.Success;

            // The shortcut applies only to the plain Search state; an instance created with
            // another state value always takes the scanning branch.
            if (((State == enumState.Search) && (Model.MyScanTemplate != null)) && (Model.UserSelectedDeviceNode != null)) {
                IntermediateState = true;
                StateMachine.SetState(enumState.DeviceParameter);
                result = enumInitializeSuccess.SuccessStateChanged;
            }
            else {
                IntermediateState = false;
                // StartScan is called only when BridgeDtmRemove returns true; if it returns false,
                // the state opens with Success and no scan is started.
                if (Model.BridgeDtmRemove(true) && (StartScan() == false)) {
                    result = enumInitializeSuccess.Failed;
                }
            }
            return result;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei jedem Druck auf Weiter aufgerufen
        /// </summary>
        public override void HandleState() {
            List<clsTopologyNodeItem> availabledevices = null;

            // Without a communication node, or with a scan state other than Success or Failed, no
            // next state is chosen here and only the base handling runs.
            if (CommunicationTopologyNode != null) {
                if (CommunicationTopologyNode.ScanState == enumTopologyNodeScanState.Success) {
                    availabledevices = GetScanNodeList(Model.ScanEngineDevice.NodeList);
                    if (availabledevices.Count == 0) {
                        StateMachine.SetStateError(false, "No devices found", "");
                        availabledevices = null;
                    }
                    else {
                        Model.SetDeviceTopologyNodeList(availabledevices);
                        // Example: with one device found and AlwaysShowDeviceSelect off, this
                        // branch is taken; two devices, or the option switched on, go to the list
                        // branch below.
                        if ((StateMachine.Configuration.AlwaysShowDeviceSelect == false) && (Model.DeviceTopologyNodeList.Count == 1)) {
                            int matchvalue = 0;
                            clsCatalogueMatch catalogmatch = Model.GetCatalogueMatch(false, null, out matchvalue);

                            if (catalogmatch != null) {
                                clsCatalogueItemCommunication catalogcommunication = Model.GetGatewayItem(catalogmatch.CatalogueNode.DTMId, catalogmatch.CatalogueNode.Name);

                                // A match counts only when its catalogue entry is a gateway item
                                // flagged as a bridge; otherwise it is discarded and the wizard
                                // goes to DTM selection.
                                if ((catalogcommunication == null) || (catalogcommunication.PWDCInfo.Bridge == false)) {
                                    catalogmatch = null;
                                }
                                else {
                                    Model.SetBridgeItem(Model.DeviceTopologyNodeList[0], catalogcommunication, false);
                                }
                            }
                            if (catalogmatch != null) {
                                StateMachine.SetState(enumState.SearchBridge);
                            }
                            else {
                                StateMachine.SetState(enumState.SelectDtm);
                            }
                        }
                        else {
                            bool isbridge = false;
                            // Every device is checked, and a single bridge-capable match among
                            // them is enough to choose the bridge device list.
                            foreach (clsTopologyNodeItem item in availabledevices) {
                                int matchvalue = 0;
                                clsCatalogueMatch catalogmatch = Model.GetCatalogueMatch(false, item, out matchvalue);

                                if (catalogmatch != null) {
                                    clsCatalogueItemCommunication catalogcommunication = Model.GetGatewayItem(catalogmatch.CatalogueNode.DTMId, catalogmatch.CatalogueNode.Name);

                                    if ((catalogcommunication == null) || (catalogcommunication.PWDCInfo.Bridge == false)) {
                                        catalogmatch = null;
                                    }
                                    else {
                                        isbridge = true;
                                    }
                                }
                            }
                            if (isbridge == true) {
                                StateMachine.SetState(enumState.SelectBridgeDevice);
                            }
                            else {
                                StateMachine.SetState(enumState.SelectDevice);
                            }
                        }
                    }
                }
                else if (CommunicationTopologyNode.ScanState == enumTopologyNodeScanState.Failed) {
                    if (CommunicationTopologyNode.IssueList.Count > 0) {
                        // Only the first issue is shown, as title and reason; any further issues
                        // are not passed on.
                        StateMachine.SetStateError(false, CommunicationTopologyNode.IssueList[0].Title, CommunicationTopologyNode.IssueList[0].Reason);
                    }
                    else {
                        StateMachine.SetStateError(false, "Scan failed", "Unexpected scan state " + CommunicationTopologyNode.ScanState);
                    }
                }
            }
            // The base clears the stored communication node, so a later Continue without a new
            // scan sees null.
            base.HandleState();
        }
    }

}
