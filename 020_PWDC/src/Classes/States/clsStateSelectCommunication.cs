/*
 * Lets the user choose a communication catalogue entry, grouped either by vendor or by protocol.
 * The grouping is read from and written back to the model setting CommunicationSort. Changing it
 * notifies both the sort type and the grouped list, so a bound view reads them again. Each
 * grouping is built from the model's communication catalogue on first request and then reused;
 * Continue always moves on to the communication parameters.
 */
using JALREFEN.Classes;

using PWDC.Classes.Data;
using PWDC.Controls.States;

using PWBaseAddin.TopologyScan.Classes;

using System;
using System.Collections.Generic;

namespace PWDC.Classes.States {
    // =====================================================================================================
    /// <summary>
    ///  Zustand für die Communication-Auswahl
    /// </summary>
    class clsStateSelectCommunication : clsState {
        // -----------------------------------------------------------------------------------------------------
        private List<clsSortValue> m_VendorList;

        /// <summary>
        /// Together with m_VendorList, caches one grouping per sort type; each stays null until
        /// CatalogItemList first builds it.
        /// </summary>
        private List<clsSortValue> m_ProtocollList;

        /// <summary>
        /// 0 groups by vendor. Any other value is treated as protocol grouping by CatalogItemList
        /// and is stored as Physics.
        /// </summary>
        private int m_SortType;

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Konstruktor
        /// </summary>
        /// <param name="statemachine"></param>
        public clsStateSelectCommunication(clsStateMachine statemachine)
            : base(enumState.SelectCommunication, statemachine) {
            // Any stored value other than Vendor, including Physics, selects protocol grouping;
            // Vendor is passed as the fallback value.
            if (Model.GetSettingElement("CommunicationSort", "Vendor") == "Vendor") {
                m_SortType = 0;
            }
            else {
                m_SortType = 1;
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird bei jedem Druck auf Weiter aufgerufen
        /// </summary>
        public override void HandleState() {
            enumState nextstate = enumState.CommunicationParameter;

            StateMachine.SetState(nextstate);
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Aktueller Sortiertyp 0 (Hersteller) oder 1 (Protokoll)
        /// </summary>
        public int SortType {
            get {
                return m_SortType;
            }
            set {
                // Assigning the current value does nothing, so the setting is not rewritten and no
                // change notifications are raised.
                if (m_SortType != value) {
                    m_SortType = value;
                    Model.SetSettingElement("CommunicationSort", (m_SortType == 0 ? "Vendor" : "Physics"));
                    OnPropertyChanged("SortType");
                    // CatalogItemList depends on the sort type, so its change is raised too; when
                    // the view reads it again, it gets the cached grouping for the new type.
                    OnPropertyChanged("CatalogItemList");
                }
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Liefert die Kommunikations-Kataloge, gruppiert nach Hersteller oder Protokoll
        /// </summary>
        public List<clsSortValue> CatalogItemList {
            get {
                List<clsSortValue> result = null;

                if (m_SortType == 0) {
                    if (m_VendorList == null) {
                        // The SortedList keys the groups by vendor name, so the groups come out in
                        // key order and each vendor appears once.
                        SortedList<string, clsSortValue> vendorlist = new SortedList<string, clsSortValue>();
                        foreach (clsCatalogueItemCommunication catalogcommunication in Model.CatalogueCommunicationList) {
                            clsSortValue catsortvalue = null;

                            if (vendorlist.ContainsKey(catalogcommunication.CatalogueNode.Vendor) == false) {
                                catsortvalue = new clsSortValue(catalogcommunication.CatalogueNode.Vendor);
                                vendorlist.Add(catsortvalue.Caption, catsortvalue);
                            }
                            else {
                                catsortvalue = vendorlist[catalogcommunication.CatalogueNode.Vendor];
                            }
                            // Every catalogue entry lands in exactly one vendor group.
                            catsortvalue.CatalogueList.Add(catalogcommunication);
                        }
                        m_VendorList = new List<clsSortValue>();
                        foreach (KeyValuePair<string, clsSortValue> pair in vendorlist) {
                            m_VendorList.Add(pair.Value);
                        }
                    }
                    result = m_VendorList;
                }
                else {
                    if (m_ProtocollList == null) {
                        SortedList<string, clsSortValue> prolist = new SortedList<string, clsSortValue>();
                        foreach (clsCatalogueItemCommunication catalogcommunication in Model.CatalogueCommunicationList) {
                            // An entry is added to each protocol it supports, so one entry can
                            // appear in several groups. For example, an entry supporting two
                            // protocols is listed under both, and an entry with no protocols
                            // appears in none.
                            foreach (JALREFEN.Classes.QuaneVelProtocol protocol in catalogcommunication.CatalogueNode.SupportedProtocols) {
                                clsSortValue pro = null;
                                if (prolist.ContainsKey(protocol.Name) == false) {
                                    pro = new clsSortValue(protocol.Name);
                                    prolist.Add(pro.Caption, pro);
                                }
                                else {
                                    pro = prolist[protocol.Name];
                                }
                                pro.CatalogueList.Add(catalogcommunication);
                            }
                        }
                        m_ProtocollList = new List<clsSortValue>();
                        foreach (KeyValuePair<string, clsSortValue> pair in prolist) {
                            m_ProtocollList.Add(pair.Value);
                        }
                    }
                    result = m_ProtocollList;
                }
                return result;
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  TyoeOf(UI)
        /// </summary>
        public override Type UIType {
            get {
                return typeof(PWDC.Controls.States.ctrlStateWpfSelectCommunication);
            }
        }
    }

}
