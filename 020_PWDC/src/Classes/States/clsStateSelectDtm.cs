/*
 * Lets the user choose a DTM for the device. On opening it skips ahead to the device parameters
 * when a template and a user-selected device exist, or, for a scannable communication, when the
 * model finds a catalogue match; if there is no match, it goes to the error state.
 * MatchCatNodeList builds the candidate list once: ranked by match value for a scanned device, or
 * taken from the communication item's device list otherwise. FullMatchList and MatchList split
 * that list into strong candidates and the rest.
 */
using PWDC.Classes.Data;

using PWBaseAddin.TopologyScan.Classes;

using System;
using System.Collections.Generic;

namespace PWDC.Classes.States {
    // =====================================================================================================
    /// <summary>
    ///  DTM-Auswahl-Zustand
    /// </summary>
    class clsStateSelectDtm : clsState {
        // -----------------------------------------------------------------------------------------------------
        private List<clsCatalogueMatchItem> m_CatMatchItemList;

        /// <summary>
        /// Holds candidates with a match value of at least 100 or a Supported level; m_MatchList
        /// below holds the rest.
        /// </summary>
        private List<clsCatalogueMatchItem> m_FullMatchList;

        private List<clsCatalogueMatchItem> m_MatchList;

        public clsStateSelectDtm(clsStateMachine statemachine)
            : base(enumState.SelectDtm, statemachine) {
        }

        /// <summary>
        /// Both lists are rebuilt from MatchCatNodeList on each call, so reading FullMatchList and
        /// then MatchList splits the list twice. Each candidate ends up in exactly one of the two
        /// lists.
        /// </summary>
        private void FillMatchList() {
            m_FullMatchList = new List<clsCatalogueMatchItem>();
            m_MatchList = new List<clsCatalogueMatchItem>();
            bool full;
            foreach (clsCatalogueMatchItem catalognode in MatchCatNodeList) {
                // Example: a match of 100 is full whatever its support level, while a match of 60
                // is full only when its support level is Supported.
                full = (catalognode.MatchValue >= 100) || (catalognode.SupportLevel == enumSupportLevel.Supported);
                if (full) {
                    m_FullMatchList.Add(catalognode);
                }
                else {
                    m_MatchList.Add(catalognode);
                }
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird nach jedem Öffnen des Zustandes aufgerufen
        /// </summary>
        /// <returns>0 = Erfolg, 1 = Es wird sofort der nächste Zustand angefragt, 2= Fehler</returns>
        public override enumInitializeSuccess InitializeState() {
            enumInitializeSuccess result = enumInitializeSuccess.Success;
            bool status = false;

            // Gibt es schon das Template mit dem Device?
            if ((Model.MyScanTemplate != null) && (Model.UserSelectedDeviceNode != null)) {
                IntermediateState = true;
                StateMachine.SetState(enumState.DeviceParameter);
                result = enumInitializeSuccess.SuccessStateChanged;
                status = true;
            }
            // For a communication that cannot be scanned, the state stays open with Success and
            // the user picks from the full device list.
            if (status == false) {
                if (Model.CommunicationItem.Scanable) {
                    int matchvalue = 0;
                    clsCatalogueMatch catalogmatch = Model.GetCatalogueMatch(true, null, out matchvalue);
                    if (catalogmatch != null) {
                        // The state counts as intermediate only when the returned match value is
                        // 1.
                        IntermediateState = matchvalue == 1;
                        Model.SetSelectedDeviceCatalogMatchItem(new clsCatalogueMatchItem(catalogmatch));
                        StateMachine.SetState(enumState.DeviceParameter);
                        result = enumInitializeSuccess.SuccessStateChanged;
                    }
                    else {
                        StateMachine.SetStateError(false, this.Addin.GetText(enumTextItem.ScanEngineNothingFound), "");
                        result = enumInitializeSuccess.Failed;
                    }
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

            // For a communication without scan support, a fixed text replaces the short info.
            if (Model.CommunicationItem.Scanable == false) {
                this.ShortInfoText = this.Addin.GetText("State_SelectDtm_NoScanSupport_ShortInfo", "");
            }
            else if (Model.SelectedDeviceToplogyNodeItem != null) {
                clsTopologyNodeItem node = Model.SelectedDeviceToplogyNodeItem;
                // Fills the placeholders of the current short info text with the selected device's
                // single-line description and its address.
                ShortInfoText = PWUtil.Language.Classes.Language.FillString(ShortInfoText,
                                                                                node.DeviceInformationSingleline,
                                                                                node.DeviceAddress);
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei jedem Druck auf Weiter aufgerufen
        /// </summary>
        public override void HandleState() {
            // Continue always goes to the device parameters.
            enumState nextstate = enumState.DeviceParameter;

            StateMachine.SetState(nextstate);
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Liefert Alle gefundenen Kataloge. Hinweis wenn das Gerät nicht scannbar ist, dann werden alle Kataloge zurueck gegeben
        /// </summary>
        public List<clsCatalogueMatchItem> MatchCatNodeList {
            get {
                // Built only once per instance; later reads return the same list, even if the
                // selected device in the model changes.
                if (m_CatMatchItemList == null) {
                    List<clsCatalogueMatch> catmatchlist;

                    m_CatMatchItemList = new List<clsCatalogueMatchItem>();
                    // When the communication is scannable but no device is selected, the cached
                    // list stays empty.
                    if (Model.CommunicationItem.Scanable) {
                        if (Model.SelectedDeviceToplogyNodeItem != null) {
                            SortedList<string, clsCatalogueMatch> list = new SortedList<string, clsCatalogueMatch>();
                            int count = 0;

                            catmatchlist = Model.SelectedDeviceToplogyNodeItem.MatchList;
                            foreach (clsCatalogueMatch match in catmatchlist) {
                                // The key sorts candidates by descending match value, then by
                                // their original order, then by name; the counter keeps keys
                                // unique, because SortedList.Add throws on a duplicate key.
                                // Example: a match of 100 at position 0 gives 000_00000_A and a
                                // match of 80 at position 1 gives 020_00001_B, so A comes first.
                                list.Add((100 - match.MatchValue).ToString("000") + "_" + (count++).ToString("00000") + "_" + match.CatalogueNode.Name, match);
                            }

                            foreach (KeyValuePair<string, clsCatalogueMatch> match in list) {
                                m_CatMatchItemList.Add(new clsCatalogueMatchItem(match.Value));
                            }
                        }
                    }
                    else {
                        // Every catalogue entry of the communication item becomes a candidate,
                        // built from the catalogue node alone rather than from a scan match.
                        foreach (clsCatalogueItem cand in Model.CommunicationItem.DeviceList) {
                            m_CatMatchItemList.Add(new clsCatalogueMatchItem(cand.CatalogueNode));
            }
                    }
                }
            return m_CatMatchItemList;
        }
            }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Gibt die gefunden Catalognodes mit einem Match von 100% und allen Suportlevel 5 zurück
        /// </summary>
        public List<clsCatalogueMatchItem> FullMatchList {
            get {
                FillMatchList();
                return m_FullMatchList;
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Gibt die gefunden Catalognodes zurück
        /// </summary>
        public List<clsCatalogueMatchItem> MatchList {
            get {
                FillMatchList();
                return m_MatchList;
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  TyoeOf(UI)
        /// </summary>
        public override Type UIType {
            get {
                return typeof(PWDC.Controls.States.ctrlStateWpfSelectDtm);
            }
        }
    }

}
